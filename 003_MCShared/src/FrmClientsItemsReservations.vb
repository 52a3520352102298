' Shows one client's item reservations (locks) on three tabs: a grid of locks, a panel of
' per-store buttons for adding a lock, and the client's sales history. The locks grid is loaded
' from TxtLockedItem_Filter through RefreshLockedItemsGridBasedOnSelectedScreenOptions.
' ShapeLockedItemsTableAndDisplayOnGrid then fills in display columns, and
' StyleLockedItems_and_LinkToDataSource rebuilds the grid columns and binds them. A lock is added
' by choosing an item, either through BtnAddItem or from a history row's lock button.
' LoadItemsBalancesOnScreen then builds one button per store that has free stock, and clicking a
' store button saves a lock and refreshes both tabs. ClientID and BtnAddItem.Tag, which holds the
' selected item code and is reset to "0", are the state that these paths share.
Imports SoftexEngine.Data_Handling_Modules
Imports SoftexEngine.Language_Handling_Modules
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Printing
Imports SoftexEngine.Files_and_PathsManipulation_Modules
Imports SoftexDAO
Imports Telerik.Reporting
Imports Telerik.Reporting.Processing
Imports Telerik.Reporting.Drawing
Imports SoftexEngine
Imports SoftexEngine.SoftexCTLS2
Imports SoftexEngine.Printing.SoftexKnownReports
Imports MC_SharedTranslation

Public Class FrmClientsItemsReservations
    Inherits BlankDocBase

    ''' <summary>
    ''' Fills both filter combos before the form loads; Load then picks the starting tab and lock
    ''' filter.
    ''' </summary>
    Public Sub New(ClientID_ As Integer, ClientName_ As String)
        '--------------------------------------------------------------------------------------------
        ' This call is required by the Windows Form Designer.
        '--------------------------------------------------------------------------------------------
        InitializeComponent()
        Me.lbltitle.Text = ClientName_
        ' After the base toolbar is trimmed, RadBtnAddNew is hidden too, so locks are only created
        ' through BtnAddItem and the per-store buttons.
        HideAllButAddBtn()
        Me.RadBtnAddNew.Visible = False
        ' Every DAO call on this form uses ClientID: the lock lists, each new lock saved, and the
        ' DocumentSideCode criterion of the order history.
        Me.ClientID = ClientID_
        Me.ClientName = ClientName_
        '-------------------------Locked Items Combo
        With TxtLockedItem_Filter
            .ClearAll()
            ' The key given to each entry is what GetCodex returns later, and
            ' RefreshLockedItemsGridBasedOnSelectedScreenOptions switches on it.
            .AddItem("مشاهدة الحجوزات الفعالة / السارية", EnumLockItemsFilter.ShowActiveLockedItems)
            .AddItem("مشاهدة الحجوزات المنتهية الصلاحية", EnumLockItemsFilter.ShowExpiredLockedItems)
        End With
        'FillGridOrdersHistory---------------------------------------------
        With txtClientOrderHistory_DateFilter
            .ClearAll()
            .AddItem("أخر 30 يوم", EnumtxtClientOrderHistory_DateFilter.Last30Days)
            .AddItem("أخر 90 يوم", EnumtxtClientOrderHistory_DateFilter.Last90Days)
            .AddItem("أخر 180 يوم", EnumtxtClientOrderHistory_DateFilter.last180Days)
            .AddItem("أخر 365 يوم", EnumtxtClientOrderHistory_DateFilter.Last365Days)
            .AddItem("فترة محددة", EnumtxtClientOrderHistory_DateFilter.Custom)
            ' Preselects the 30-day range so the history tab opens with a date range already
            ' chosen.
            .LockOnKey(EnumtxtClientOrderHistory_DateFilter.Last30Days)
        End With
        ' The base form's Load would clear every combo, this choice among them.
        Me.DisableClear = True
        '----------------------------------------------------------------
        ApplySecurity()
    End Sub
#Region " Variables "

    ''' <summary>
    ''' Fixed for the form's lifetime; the constructor sets it and only queries and saves read it.
    ''' </summary>
    Private ClientID As Integer
    Private ClientName As String
#End Region
#Region " Delegates "
    ''' <summary>
    ''' Shadows the base routine. checksec(830) also decides in
    ''' StyleClientOrderHistory_and_LinkToDataSource whether the history grid gets its lock column,
    ''' so one check gates both ways of starting a new lock.
    ''' </summary>
    Private Shadows Sub ApplySecurity()
        Me.BtnAddItem.Enabled = checksec(830)
    End Sub
#End Region

#Region "Form Control - Generic"

    ''' <summary>
    ''' Setting the filter key is what loads the locks grid. BtnDynamicAdd_Click likewise calls
    ''' LockOnKey in place of a direct refresh when the filter is not already on active locks.
    ''' </summary>
    Private Sub FrmClientsItemsReservations_Load(sender As System.Object, e As System.EventArgs) Handles MyBase.Load
        Me.Cursor = Cursors.WaitCursor
        Try
            Me.RadPagesControl.SelectedPage = Me.TabLockedItems
            Me.TxtLockedItem_Filter.LockOnKey(EnumLockItemsFilter.ShowActiveLockedItems)

        Catch ex As Exception
            Dim Str As String = ex.ToString & ":: @" & Me.Name & ".load"
            LogError(Str)
            ' Any failure while opening shows the generic error and closes the form, so it never
            ' stays open half set up.
            Connerror("")
            Me.Close()
        Finally
            Me.Cursor = Cursors.Arrow
        End Try
    End Sub

#End Region

#Region "Locked Items Tab"

    Private Sub ChkAdvancedSearch_LockedItemsGrid_ToggleStateChanged(ByVal sender As Object, ByVal args As Telerik.WinControls.UI.StateChangedEventArgs) Handles ChkAdvancedSearch_LockedItemsGrid.ToggleStateChanged
        Me.Cursor = Cursors.WaitCursor
        ' Shows or hides the grid's filter row; BestFitColumns re-sizes the columns to the changed
        ' layout.
        GRD_LockedItems.EnableFiltering = ChkAdvancedSearch_LockedItemsGrid.Checked
        GRD_LockedItems.BestFitColumns()
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub TxtLockedItem_Filter_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TxtLockedItem_Filter.SelectedIndexChanged
        RefreshLockedItemsGridBasedOnSelectedScreenOptions()
    End Sub

    ''' <summary>
    ''' Unbinds the grid first, so the old rows are gone even when the query fails or the filter key
    ''' matches no Case. Both cases ask for lock status Locked and differ only in the two booleans:
    ''' (True, False) for active and (False, True) for expired.
    ''' </summary>
    Private Sub RefreshLockedItemsGridBasedOnSelectedScreenOptions()
        GRD_LockedItems.DataSource = Nothing
        Me.Cursor = Cursors.WaitCursor
        Using DAO_ = New ClientsItemsLocks_DAO(ConnStr, DBName)
            Try
                Select Case TxtLockedItem_Filter.GetCodex
                    Case EnumLockItemsFilter.ShowActiveLockedItems
                        ' RangeInfo is passed with False here, whereas GetOrderHistoryDataTable
                        ' passes True with real From/To dates.
                        ShapeLockedItemsTableAndDisplayOnGrid(DAO_.GetLockedItems_DataTable(Me.ClientID, ClientsItemsLocks_DAO.EnumLockStatus.Locked, True, False, New SoftexDAO.RangeInfo(False, 0, 0), 0, 0))
                    Case EnumLockItemsFilter.ShowExpiredLockedItems
                        ShapeLockedItemsTableAndDisplayOnGrid(DAO_.GetLockedItems_DataTable(Me.ClientID, ClientsItemsLocks_DAO.EnumLockStatus.Locked, False, True, New SoftexDAO.RangeInfo(False, 0, 0), 0, 0))
                End Select

            Catch ex As Exception
                ' The log tag names the combo handler even when this routine runs from
                ' BtnDynamicAdd_Click.
                Dim Str As String = ex.ToString & " :: @" & Me.Name & ".TxtLockedItem_Filter_SelectedIndexChanged"
                LogError(Str)
                Connerror("")

            Finally
                Me.Cursor = Cursors.Arrow
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Adds display-only columns to the DAO table and fills them row by row. Store, item and user
    ''' names come from GetDataBySerial lookups into the store, item and user tables by the row's
    ''' codes, and lockstatusstr is the status name in the current Lang.
    ''' </summary>
    Private Function ShapeLockedItemsTableAndDisplayOnGrid(ByVal TBL_ As DataTable)
        With TBL_.Columns
            .Add("selected", GetType(Int32))
            .Add("storename", GetType(String))
            .Add("itemname", GetType(String))
            ' Declared DateTime although filled from ToShortDateString: the column converts the
            ' string back to a DateTime, which keeps only the date part of the server time.
            .Add("lockdatestr", GetType(DateTime))
            .Add("lockvalidtillstr", GetType(DateTime))
            .Add("lockstatusstr", GetType(String))
            .Add("lockedbyName", GetType(String))
        End With
        Dim Myrow As DataRow
        For Each Myrow In TBL_.Rows
            ' Starts every row unticked for the pinned checkbox column bound to "selected".
            Myrow("selected") = 0
            Myrow("storename") = GetDataBySerial(Myrow("store"), Getstores(False), "name")
            Myrow("itemname") = GetDataBySerial(Myrow("itemcode"), GetItems(False), "name")
            Myrow("lockdatestr") = getdate(Myrow("servernow_Datex")).ToShortDateString
            Myrow("lockvalidtillstr") = getdate(Myrow("lockvalidtill")).ToShortDateString
            Myrow("lockstatusstr") = ClientsItemsLocks_DAO.GetLockStatusName(CType(Myrow("lockstatus"), ClientsItemsLocks_DAO.EnumLockStatus), Lang)
            Myrow("lockedbyname") = GetDataBySerial(Myrow("scode"), GetSoftUsers(False), "name")
        Next Myrow
        ' Leaves every row Unchanged, so drv.Delete in MnuDeleteLockedItems_Click marks the row
        ' Deleted and the default view stops showing it.
        TBL_.AcceptChanges()
        ' Sorts on the raw server timestamp and not on lockdatestr, so locks made on the same day
        ' still come out newest first.
        TBL_.DefaultView.Sort = "servernow_Datex desc"
        StyleLockedItems_and_LinkToDataSource(TBL_)
    End Function

    ''' <summary>
    ''' Rebuilds the grid columns on every load: a pinned checkbox, an image column that opens the
    ''' context menu, then read-only text columns bound by name (FieldName = Name). It binds the
    ''' DefaultView, so the descending sort set by the caller applies.
    ''' </summary>
    Private Sub StyleLockedItems_and_LinkToDataSource(ByVal TBlData_ As DataTable)
        With Me.GRD_LockedItems
            ' Unbinds before Columns.Clear so the grid is not bound to a table while its columns
            ' are removed and re-added.
            .DataSource = Nothing
            .TableElement.RowHeight = 35
            .TableElement.TableHeaderHeight = 50
            With .Columns
                .Clear()
                Dim ChkSelect As New Telerik.WinControls.UI.GridViewCheckBoxColumn("selected", "selected")
                With ChkSelect
                    .HeaderText = ""
                    .ThreeState = False
                    .Name = "chkselected"
                    .TextAlignment = ContentAlignment.MiddleCenter
                    .IsPinned = True
                    .AllowReorder = False
                    .VisibleInColumnChooser = False
                    .MinWidth = 40
                    .AllowFiltering = False
                End With
                .Add(ChkSelect)
                ' Its field ClipImg is not among the table's columns;
                ' GRD_LockedItems_CellFormatting draws the clip image for each cell.
                Dim BtnClipClm As New Telerik.WinControls.UI.GridViewImageColumn
                With BtnClipClm
                    .Name = "Clip"
                    .HeaderText = ""
                    .ImageLayout = ImageLayout.Center
                    .FieldName = "ClipImg"
                    .AllowSort = False
                    .MinWidth = 50
                    .AllowReorder = False
                    .VisibleInColumnChooser = False
                    .AllowFiltering = False
                End With
                .Add(BtnClipClm)
                .Add("lockdatestr", "تاريخ الحجز")
                ' .Item(.Count - 1) is the column just added, so each With block sets up only its
                ' own column.
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .FormatString = "{0:d}"
                    .ReadOnly = True
                    .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                    .MinWidth = 70
                End With

                .Add("itemname", MC_Translation.Items_Fields.ItemName)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                    .ReadOnly = True
                    .MinWidth = 150
                End With
                .Add("storename", MC_Translation.Fields_Common_Use.StoreName)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                    .ReadOnly = True
                    .MinWidth = 100
                End With
                .Add("qty", MC_Translation.Fields_Common_use.Qty)
                With .Item(.Count - 1)
                    .ReadOnly = True
                    .FieldName = .Name
                    .MinWidth = 40
                    .FormatString = "{0:N2}"
                End With
                .Add("LockValidTillstr", "سريان الحجز حتى")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .FormatString = "{0:d}"
                    .ReadOnly = True
                    .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                    .MinWidth = 70
                End With
                .Add("lockedbyname", "مسئول الحجز")
                With .Item(.Count - 1)
                    .ReadOnly = True
                    .FieldName = .Name
                    .MinWidth = 40
                End With
                .Add("remarks", MC_Translation.Fields_Common_use.Remarks)
                With .Item(.Count - 1)
                    .ReadOnly = True
                    .FieldName = .Name
                    .MinWidth = 200
                End With
                ' Shows servernow exactly as the DAO returned it; only the lock date gets a
                ' date-only copy.
                .Add("servernow", MC_Translation.Fields_Common_use.SavedOn_ServerNow)
                With .Item(.Count - 1)
                    .ReadOnly = True
                    .FieldName = .Name
                    .MinWidth = 40
                End With
            End With
            .DataSource = TBlData_.DefaultView
            .BestFitColumns()
        End With
    End Sub

    ''' <summary>
    ''' Writes the checkbox editor's value straight into the cell and ends the edit, so "selected"
    ''' in the row changes on the click itself and not when the cell loses focus.
    ''' </summary>
    Private Sub GRDLockedItems_ValueChanged(sender As Object, e As EventArgs) Handles GRD_LockedItems.ValueChanged
        If TypeOf sender Is Telerik.WinControls.UI.RadCheckBoxEditor Then
            GRD_LockedItems.CurrentCell.Value = CType(GRD_LockedItems.ActiveEditor, Telerik.WinControls.UI.IValueEditor).Value
            GRD_LockedItems.EndEdit()
        End If
    End Sub

    ''' <summary>
    ''' RowIndex and ColumnIndex greater than -1 limit the image to data cells; header and filter
    ''' cells are left alone.
    ''' </summary>
    Private Sub GRD_LockedItems_CellFormatting(sender As Object, e As Telerik.WinControls.UI.CellFormattingEventArgs) Handles GRD_LockedItems.CellFormatting
        With e
            If .RowIndex > -1 AndAlso .ColumnIndex > -1 Then
                Select Case Me.GRD_LockedItems.Columns(.ColumnIndex).Name
                    Case "Clip"
                        CType(e.CellElement, Telerik.WinControls.UI.LightVisualElement).Image = SharedResources.clip

                End Select
            End If
        End With
    End Sub


    ''' <summary>
    ''' Column names are lowercased before matching, so "Clip" as named in the Style routine matches
    ''' "clip" here.
    ''' </summary>
    Private Sub GRD_LockedItems_CellClick(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles GRD_LockedItems.CellClick

        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
            Select Case Me.GRD_LockedItems.Columns(e.ColumnIndex).Name.ToLower
                Case "clip"
                    ' Opens the delete and edit-remarks menu at the mouse, and those handlers act
                    ' on the grid's selected row.
                    Me.MnuContext_LockedItems_Functions.Show(Windows.Forms.Cursor.Position.X, Windows.Forms.Cursor.Position.Y)
                Case "chkselected"
                    ' Commits the checkbox and validates at once, so the tick lands in the data
                    ' row without waiting for the user to leave the cell.
                    GRD_LockedItems.EndEdit()
                    ValidateChildren()
            End Select

        End If
    End Sub

    ''' <summary>
    ''' Needs permission 833 when the lock's scode is the current user and 834 otherwise. After the
    ''' user confirms, it deletes the lock by serial and, on Success, removes the row locally in
    ''' place of reloading the grid.
    ''' </summary>
    Private Sub MnuDeleteLockedItems_Click(sender As System.Object, e As System.EventArgs) Handles MnuDeleteLockedItems.Click
        Try
            Dim drv = GetSelectedDatarow(Me.GRD_LockedItems)
            If drv("scode") = StartupRoutines.Scode Then
                'can delete if this user is locker 
                If Not checksec(833) Then 'delete my locks
                    Throw New SoftexEngine.SoftexException(MC_Translation.UserSecurityErrors.CurrentUserDoesNotHaveRequiredPermissions_Generic)
                End If
            ElseIf Not checksec(834) Then ' i can delete stocks locked by other users
                Throw New SoftexEngine.SoftexException(MC_Translation.UserSecurityErrors.CurrentUserDoesNotHaveRequiredPermissions_Generic)
            End If

            ' Quantity is formatted to two places, for example 5 shows as 5.00, followed by the
            ' item and store names on their own lines.
            If Conf("تأكيد حذف حجز الكمية: " & _
                     Format(drv("qty"), "0.00") & System.Environment.NewLine & _
                       drv("Itemname") & System.Environment.NewLine & drv("storename") & MC_Translation.Keyword_QuestionMark, False) Then
                Using ClientsItemsLocks_DAOBL_ = New ClientsItemsLocks_DAO(ConnStr, DBName)
                    If ClientsItemsLocks_DAOBL_.DeleteItem(CInt(drv("serial")), Nothing) = ClientsItemsLocks_DAO.EnumDeleteClientsItemsLock.Success Then
                        drv.Delete()
                        Msg(MC_Translation.InfoMessages.Record_Deleted_Successfully, "", Nothing, False)
                    Else
                        ' Any result but Success is raised as a plain Exception, so it is logged.
                        ' SoftexException, used for the permission cases, only shows its message.
                        Throw New Exception("Internal Dao Error @DeleteItem: " & drv("serial"))
                    End If
                End Using
            End If

        Catch Ex As SoftexException
            Connerror(Ex.ErrorMessage)
        Catch Ex As Exception
            Dim Str As String = Ex.ToString & " ::@" & Me.Name & ".MnuDeleteLockedItems"
            LogError(Str)
            Connerror("")
        End Try
    End Sub

    ''' <summary>
    ''' Uses the same owner check as delete, with 831 for the user's own locks and 832 for other
    ''' users' locks. The remarks prompt is prefilled with the current remarks and limited to 200;
    ''' on OK the text is saved through the DAO and copied into the row so the grid shows it without
    ''' a reload.
    ''' </summary>
    Private Sub MnuEditLockedItemRemarks_Click(sender As System.Object, e As System.EventArgs) Handles MnuEditLockedItemRemarks.Click
        Try
            Dim drv = GetSelectedDatarow(Me.GRD_LockedItems)
            If drv("scode") = StartupRoutines.Scode Then
                'can edit remarks if this user is locker
                If Not checksec(831) Then
                    Throw New SoftexEngine.SoftexException(MC_Translation.UserSecurityErrors.CurrentUserDoesNotHaveRequiredPermissions_Generic)
                End If
            ElseIf Not checksec(832) Then 'can edit remarks locked by other user
                Throw New SoftexEngine.SoftexException(MC_Translation.UserSecurityErrors.CurrentUserDoesNotHaveRequiredPermissions_Generic)
            End If

            If getmsg("برجاء إدخال ملاحظات الحجز على: " & drv("itemname") & System.Environment.NewLine & _
                      "على مخزن: " & drv("storename"), 200, "", drv("remarks"), "", False) Then
                Using DAOBL_ As New ClientsItemsLocks_DAO(ConnStr, DBName)
                    DAOBL_.Remarks(drv("serial"), True, True, Nothing) = UserStr.ToString
                    drv("remarks") = UserStr.Trim
                End Using
            End If

        Catch Ex As SoftexException
            Connerror(Ex.ErrorMessage)
        Catch Ex As Exception
            Dim Str As String = Ex.ToString & " ::@" & Me.Name & ".MnuEditLockedItemRemarks"
            LogError(Str)
            Connerror("")
        End Try
    End Sub
#End Region

#Region "AddNewItem"

    ''' <summary>
    ''' BtnAddItem is the item picker. It offers only rows with status 1 and the standard item type;
    ''' the enum's numeric value is joined into the RowFilter text.
    ''' </summary>
    Private Sub BtnAddItem_Click(sender As System.Object, e As System.EventArgs) Handles BtnAddItem.Click
        Using ItemDV As DataView = New DataView(GetItems(False))
            ItemDV.RowFilter = "status=1 and itemtype=" & SystemEnums.ItemType.StandardItem

            Dim Item_LI As List(Of SoftexEngine.SoftexCTLS2.ListItem)
            Try
                Item_LI = SharedFunctions.GetItem(ItemDV.ToTable, SystemEnums.ItemFilterType.AllItems, True)
                ' Nothing from GetItem leaves the screen unchanged; an empty list or more than one
                ' pick raises the one-item message.
                If Not IsNothing(Item_LI) Then
                    If Item_LI.Count > 1 Or Item_LI.Count = 0 Then
                        Throw New SoftexEngine.SoftexException("رجاء إختيار صنف واحد")
                    Else
                        LoadItemsBalancesOnScreen(CInt(Item_LI(0).MyValue), Item_LI(0).MyText)
                    End If
                End If
            Catch Ex As SoftexException
                Connerror(Ex.ErrorMessage)
            Catch Ex As Exception
                Dim Str As String = Ex.ToString & ":: @" & Me.Name & ".BtnAddItem_Click"
                LogError(Str)
                Connerror("")
            End Try
        End Using
    End Sub

    ''' <summary>
    ''' Shows stock per store for one item as clickable buttons. The item selector is reset to the
    ''' "please select" text with Tag "0" before loading, so a failure leaves GetSelectedItemCode
    ''' returning 0 and not a half-loaded item.
    ''' </summary>
    Private Sub LoadItemsBalancesOnScreen(ByVal ItemCode_ As String, ByVal ItemName_ As String)
        Me.Cursor = Cursors.WaitCursor
        Try
            'reset controls
            With Me.BtnAddItem
                .Text = MC_Translation.Validation_CommonErrors.PleaseSelectItem
                .Tag = "0"
            End With
            ' Old store buttons are taken off the panel before the new set is added, and are
            ' disposed once the current event has finished.
            Dim OldBtns As List(Of Control) = Me.PanelFlow_ItemsStocks.Controls.Cast(Of Control).ToList()
            Me.PanelFlow_ItemsStocks.Controls.Clear()
            If OldBtns.Count > 0 Then
                ' This routine also runs from a store button's own Click (via
                ' BtnDynamicAdd_Click), so that button is among OldBtns and must outlive the
                ' handler still running.
                Me.BeginInvoke(New Action(Of List(Of Control))(AddressOf DisposeOldStoreButtons), OldBtns)
            End If
            'gathering data
            Dim Dt As DataTable
            ' Passes 0 in the last argument; BtnDynamicAdd_Click passes one store's code there and
            ' reads a single row back.
            Dt = ItemAccount.GetItemInventory_OverStores(CInt(ItemCode_), 0, 0, False, True, 0)
            Dim Myrow As DataRow
            Dim NewBTN As Windows.Forms.Button
            For Each Myrow In Dt.Rows
                ' A button is made only when free stock is positive: qty 10 with 4 locked gives a
                ' button showing 6 available, and qty 10 with 10 locked gives none.
                If (Myrow("qty") - Myrow("lockeditemsqty")) > 0 Then
                    NewBTN = New Windows.Forms.Button()
                    With NewBTN
                        .Width = 200
                        .Height = 100
                        .ForeColor = Color.Black
                        .Name = "btnstore_" & Myrow("store")
                        ' The store code in Tag is what BtnDynamicAdd_Click reads to know which
                        ' store was clicked.
                        .Tag = Myrow("store")
                        ' Each handler is removed again in DisposeOldStoreButtons when the buttons
                        ' are replaced.
                        AddHandler NewBTN.Click, AddressOf Me.BtnDynamicAdd_Click
                        UpdateBTnTagWithStockInfo(NewBTN, Myrow("store"), Myrow("qty"), Myrow("LockedItemsQty"))
                    End With
                    Me.PanelFlow_ItemsStocks.Controls.Add(NewBTN)
                End If
            Next
            ' The item code and name are stored only after every button is built, so the selector
            ' shows an item only when loading finished.
            With Me.BtnAddItem
                .Tag = ItemCode_
                .Text = ItemName_
            End With
        Catch Ex As System.Exception
            Dim Str As String = Ex.ToString & " :: @FrmClientsItemsReservations.LoadItemsBalancesOnScreen"
            LogError(Str)
            Connerror("")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Sets only the button Text: store name and balance, then locked and available lines when
    ''' LockedQty is above 0. Stock 10 with 4 locked reads balance 10.00, locked 4.00, available
    ''' 6.00.
    ''' </summary>
    Private Sub UpdateBTnTagWithStockInfo(ByVal Btn_ As Windows.Forms.Button, ByVal StoreID As Integer, ByVal StockQty As Decimal, ByVal LockedQty As Decimal)
        With Btn_
            .Text = GetDataBySerial(StoreID, Getstores(False), "name") & _
                    System.Environment.NewLine & "رصيد: " & Format(StockQty, "0.00")
            If LockedQty > 0 Then
                .Text &= System.Environment.NewLine & "محجوز: " & Format(LockedQty, "0.00") & System.Environment.NewLine & "المتاح: " & Format(StockQty - LockedQty, "0.00")
            End If
        End With
    End Sub

    ''' <summary>
    ''' Re-reads the clicked store's stock, so the maximum comes from current data and not from the
    ''' figures shown when the button was built, then updates the button with them. It asks for a
    ''' quantity (up to 8 characters, default "1"), checks it, and saves a lock for ClientID with an
    ''' expiry 30 days from now.
    ''' </summary>
    Private Sub BtnDynamicAdd_Click(sender As System.Object, e As System.EventArgs)
        Me.Cursor = Cursors.WaitCursor
        Try
            Dim Btn As Windows.Forms.Button
            Btn = sender
            If GetSelectedItemCode() = 0 Then
                Throw New SoftexException(MC_Translation.Validation_CommonErrors.PleaseSelectItem)
            Else
                If CInt(Btn.Tag) = 0 Then
                    Throw New SoftexException(MC_Translation.Validation_CommonErrors.PleaseSelectStore)
                Else
                    Dim StockDt As DataTable
                    StockDt = ItemAccount.GetItemInventory_OverStores(CInt(Me.BtnAddItem.Tag), 0, 0, False, True, CInt(Btn.Tag))
                    If StockDt.Rows.Count > 0 Then
                        UpdateBTnTagWithStockInfo(Btn, CInt(Btn.Tag), StockDt.Rows(0)("qty"), StockDt.Rows(0)("LockedItemsQty"))
                        Dim AvailQty As Decimal = StockDt.Rows(0)("qty") - StockDt.Rows(0)("LockedItemsQty")
                        If getmsg("رجاء إدخال الكمية المطلوب حجزها بحد أقصى: " & AvailQty.ToString("0.00"), 8, "", "1", "", False) Then
                            ' IsNumeric is checked first so Val never turns text into 0 unnoticed.
                            ' Zero and negative numbers are rejected, and so is 7.5 when 6.00 is
                            ' available.
                            If Not IsNumeric(UserStr) OrElse Val(UserStr) <= 0 Then
                                Throw New SoftexException(MC_Translation.KeyWord_Please_Enter_Values_In_numbers_Only)
                            ElseIf Val(UserStr) > AvailQty Then
                                Throw New SoftexException("الحد الأقصى المتاح هو: " & AvailQty.ToString("0.00"))
                            Else
                                Dim LockingQty As Decimal = Val(UserStr)
                                Using Lock_DAO As New ClientsItemsLocks_DAO(ConnStr, DBName)
                                    With Lock_DAO
                                        Dim Res_ As SoftexDAO.Result
                                        ' The validity date is getdatex of Now plus 30 days; the
                                        ' saved lock starts from the quantity entered and the
                                        ' current user's Scode.
                                        Dim SavResult = .SaveData(0, ClientID, GetSelectedItemCode(), CInt(Btn.Tag), LockingQty, 1, 0, StartupRoutines.Scode, 1, "", getdatex(Now.AddDays(30)), Nothing)
                                        Res_ = SavResult.Result_
                                        If Res_ = SoftexDAO.Result.Success Then
                                            Msg("تم حجز الكمية بنجاح ...", "", Nothing, False)
                                            'refresh
                                            LoadItemsBalancesOnScreen(GetSelectedItemCode, Me.BtnAddItem.Text)
                                            Me.RadPagesControl.SelectedPage = Me.TabLockedItems
                                            ' When the filter already shows active locks,
                                            ' LockOnKey would not change the selection, so the
                                            ' grid is refreshed directly. Otherwise switching the
                                            ' key triggers the refresh.
                                            If TxtLockedItem_Filter.GetCodex = EnumLockItemsFilter.ShowActiveLockedItems Then
                                                RefreshLockedItemsGridBasedOnSelectedScreenOptions()
                                            Else
                                                TxtLockedItem_Filter.LockOnKey(EnumLockItemsFilter.ShowActiveLockedItems)
                                            End If
                                        Else
                                            Throw New Exception("Internal Dao Erro While Adding ItemLocked Qty")
                                        End If
                                    End With
                                End Using
                            End If
                        End If
                    Else
                        ' No stock row for the store resets the button to a zero balance and saves
                        ' nothing.
                        UpdateBTnTagWithStockInfo(Btn, CInt(Btn.Tag), 0, 0)
                    End If
                End If
            End If
        Catch Ex As SoftexException
            Connerror(Ex.ErrorMessage)
        Catch Ex As Exception
            Dim Str As String = Ex.ToString & " :: @" & Me.Name & " .BtnDynamicAdd_Click"
            LogError(Str)
            Connerror("")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Runs through BeginInvoke after the triggering event returns. It unhooks each old button's
    ''' Click before disposing it.
    ''' </summary>
    Private Sub DisposeOldStoreButtons(ByVal OldBtns_ As List(Of Control))
        For Each OldCtl As Control In OldBtns_
            RemoveHandler OldCtl.Click, AddressOf Me.BtnDynamicAdd_Click
            OldCtl.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Without a selected item it only shows the select-item message; otherwise it rebuilds the
    ''' store buttons with fresh balances.
    ''' </summary>
    Private Sub BtnRefereshITemsBalances_Click(sender As System.Object, e As System.EventArgs) Handles BtnRefereshITemsBalances.Click
        If GetSelectedItemCode() = 0 Then
            Connerror(MC_Translation.Validation_CommonErrors.PleaseSelectItem)
        Else
            Me.Cursor = Cursors.WaitCursor
            LoadItemsBalancesOnScreen(CStr(GetSelectedItemCode), Me.BtnAddItem.Text)
            Me.Cursor = Cursors.Arrow
        End If
    End Sub

    ''' <summary>
    ''' 0 means no item: Tag is Nothing, the reset value "0", or text that Val reads as 0. Otherwise
    ''' Tag holds the item code set by LoadItemsBalancesOnScreen.
    ''' </summary>
    Private Function GetSelectedItemCode() As Integer
        If IsNothing(Me.BtnAddItem.Tag) Then
            Return 0
        Else
            Return CInt(Val(Me.BtnAddItem.Tag))
        End If
    End Function

#End Region

#Region "Usual Items"

    ''' <summary>
    ''' Hides the custom-date panel and unbinds the history grid on every change, so rows from an
    ''' old range are never shown under a new one. Each preset sets From to today minus 30, 90, 180
    ''' or 365 days and To to today. Custom starts with the 90-day range and shows the panel for
    ''' editing.
    ''' </summary>
    Private Sub txtClientOrderHistory_DateFilter_SelectedIndexChanged(sender As Object, e As EventArgs) Handles txtClientOrderHistory_DateFilter.SelectedIndexChanged
        Me.PanelDateFilters_UsualItems.Visible = False
        Me.GrdOrdersHistory.DataSource = Nothing
        Select Case txtClientOrderHistory_DateFilter.GetCodex
            Case EnumtxtClientOrderHistory_DateFilter.Last30Days
                Me.txtorderHistory_FromDate.Value = Now.AddDays(-30).ToShortDateString
                Me.txtorderHistory_ToDate.Value = Now.ToShortDateString
            Case EnumtxtClientOrderHistory_DateFilter.Last90Days
                Me.txtorderHistory_FromDate.Value = Now.AddDays(-90).ToShortDateString
                Me.txtorderHistory_ToDate.Value = Now.ToShortDateString
            Case EnumtxtClientOrderHistory_DateFilter.last180Days
                Me.txtorderHistory_FromDate.Value = Now.AddDays(-180).ToShortDateString
                Me.txtorderHistory_ToDate.Value = Now.ToShortDateString
            Case EnumtxtClientOrderHistory_DateFilter.Last365Days
                Me.txtorderHistory_FromDate.Value = Now.AddDays(-365).ToShortDateString
                Me.txtorderHistory_ToDate.Value = Now.ToShortDateString
            Case EnumtxtClientOrderHistory_DateFilter.Custom
                Me.txtorderHistory_FromDate.Value = Now.AddDays(-90).ToShortDateString
                Me.txtorderHistory_ToDate.Value = Now.ToShortDateString
                Me.PanelDateFilters_UsualItems.Visible = True
        End Select

    End Sub


#End Region

#Region "Order History"
    Private Sub ChkAdvancedSearch_OrdersHistory_ToggleStateChanged(ByVal sender As Object, ByVal args As Telerik.WinControls.UI.StateChangedEventArgs) Handles ChkAdvancedSearch_OrdersHistory.ToggleStateChanged
        Me.Cursor = Cursors.WaitCursor
        ' Same filter-row toggle as the locks grid, applied to the history grid.
        Me.GrdOrdersHistory.EnableFiltering = Me.ChkAdvancedSearch_OrdersHistory.Checked
        Me.GrdOrdersHistory.BestFitColumns()
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Reads this client's sales moves between the From and To dates. It ANDs three criteria:
    ''' movedate between the two dates, DocumentSideCode equal to ClientID, and doctype in the list
    ''' of Sales_Invoice and Inner_Sales. Itemcode, Store, Coin, Qtyout and Price are requested
    ''' because the shaping step builds names and totals from them.
    ''' </summary>
    Private Function GetOrderHistoryDataTable() As DataTable
        Using DAO = New ItemMoves_View_DAO(ConnStr, DBName)
            Dim Columns As New List(Of ItemMoves_View_DAO.EnumColumns)
            Dim Critr As New List(Of ItemMoves_View_DAO.Criteria)
            'GetData
            With Columns
                .Add(ItemMoves_View_DAO.EnumColumns.Movedate)
                .Add(ItemMoves_View_DAO.EnumColumns.Doctype)
                .Add(ItemMoves_View_DAO.EnumColumns.DocumentCode)
                .Add(ItemMoves_View_DAO.EnumColumns.Qtyout)
                .Add(ItemMoves_View_DAO.EnumColumns.Packcode)
                .Add(ItemMoves_View_DAO.EnumColumns.Packsize)
                .Add(ItemMoves_View_DAO.EnumColumns.Price)
                .Add(ItemMoves_View_DAO.EnumColumns.Coin)
                .Add(ItemMoves_View_DAO.EnumColumns.Coinrate)
                .Add(ItemMoves_View_DAO.EnumColumns.Remarks)
                .Add(ItemMoves_View_DAO.EnumColumns.Itemcode)
                .Add(ItemMoves_View_DAO.EnumColumns.Store)
            End With
            With Critr
                .Add(New ItemMoves_View_DAO.Criteria(ItemMoves_View_DAO.EnumColumns.Movedate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, getdatex(txtorderHistory_FromDate.Value), getdatex(txtorderHistory_ToDate.Value)), SoftexDAO.EnumOperation.Between, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                .Add(New ItemMoves_View_DAO.Criteria(ItemMoves_View_DAO.EnumColumns.DocumentSideCode, SoftexDAO.EnumDataType.Int, ClientID, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                Dim Doctypes As New List(Of Integer)
                With Doctypes
                    .Add(SystemEnums.EnumDocTypes.Sales_Invoice)
                    .Add(SystemEnums.EnumDocTypes.Inner_Sales)
                End With
                .Add(New ItemMoves_View_DAO.Criteria(ItemMoves_View_DAO.EnumColumns.Doctype, SoftexDAO.EnumDataType.ListOfInteger, Doctypes, SoftexDAO.EnumOperation.EqualList, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
            End With

            ' On a DAO error this logs and returns Nothing, so the caller's shaping step then
            ' fails and its general Catch logs again and shows the generic error.
            Try
                Return DAO.GetDataTable(Columns, Critr, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
            Catch ex As Exception
                Dim Str As String = ex.ToString & " :: @" & Me.Name & ".GetOrderHistoryDataTable"
                LogError(Str)
                Return Nothing
            End Try
        End Using
    End Function

    Private Sub BtnLoadOrdersHistory_Click(sender As System.Object, e As System.EventArgs) Handles BtnLoadOrdersHistory.Click
        Me.Cursor = Cursors.WaitCursor
        Try
            ' Only From later than To is refused; the same day for both is a valid one-day range.
            If Me.txtorderHistory_FromDate.Value > Me.txtorderHistory_ToDate.Value Then
                Throw New SoftexException("برجاء مراجعة التواريخ المطلوبة")
            End If
            ShapeClientsOrderHistoryTableAndDisplayOnGrid(GetOrderHistoryDataTable)
        Catch Ex As SoftexException
            Connerror(Ex.ErrorMessage)
        Catch Ex As Exception
            Dim Str As String = Ex.ToString & " :: @" & Me.Name & ".BtnLoadOrdersHistory_Click"
            LogError(Str)
            Connerror("")
        Finally
            Me.Cursor = Cursors.Arrow
        End Try

    End Sub

    ''' <summary>
    ''' Adds and fills display columns. total is qtyout × price, for example 3 × 12.50 = 37.50.
    ''' docname is the document type name, a colon, then DocumentCode. Store, item and coin codes
    ''' become names. The view is sorted on the raw movedate, newest first.
    ''' </summary>
    Private Function ShapeClientsOrderHistoryTableAndDisplayOnGrid(ByVal TBL_ As DataTable)
        With TBL_.Columns
            .Add("storename", GetType(String))
            .Add("itemname", GetType(String))
            .Add("movedatestr", GetType(DateTime))
            .Add("docname", GetType(String))
            .Add("total", GetType(Decimal))
            .Add("coinname", GetType(String))
        End With
        Dim Myrow As DataRow
        For Each Myrow In TBL_.Rows
            Myrow("coinname") = SharedFunctions.GetCoinName(Myrow("coin"))
            Myrow("total") = Myrow("qtyout") * Myrow("price")
            Myrow("storename") = GetDataBySerial(Myrow("store"), Getstores(False), "name")
            Myrow("itemname") = GetDataBySerial(Myrow("itemcode"), GetItems(False), "name")
            Myrow("docname") = SharedFunctions.GetDocname(CInt(Myrow("doctype")), True) & ": " & Myrow("DocumentCode")
            Myrow("movedatestr") = getdate(Myrow("movedate")).ToShortDateString
        Next Myrow
        TBL_.AcceptChanges()
        TBL_.DefaultView.Sort = "movedate desc"
        StyleClientOrderHistory_and_LinkToDataSource(TBL_)
    End Function

    ''' <summary>
    ''' The whole grid is read-only. The lock command column is added only when checksec(830)
    ''' passes, so without that permission the history tab offers no way to start a lock.
    ''' </summary>
    Private Sub StyleClientOrderHistory_and_LinkToDataSource(ByVal TBlData_ As DataTable)
        With Me.GrdOrdersHistory
            .DataSource = Nothing
            .TableElement.RowHeight = 35
            .TableElement.TableHeaderHeight = 50
            .ReadOnly = True
            With .Columns
                .Clear()
                If checksec(830) Then
                    Dim LoockItemClm As New Telerik.WinControls.UI.GridViewCommandColumn()
                    With LoockItemClm
                        .Name = "btnlockitem"
                        .HeaderText = ""
                        .DefaultText = "حجز الصنف"
                        .UseDefaultText = True
                        .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                        .MinWidth = 80
                        .AllowSort = False
                        .AllowReorder = False
                        .VisibleInColumnChooser = False
                        .AllowFiltering = False
                    End With
                    .Add(LoockItemClm)
                End If

                .Add("movedatestr", MC_Translation.Fields_Common_use.DateField)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .FormatString = "{0:d}"
                    .TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
                    .MinWidth = 70
                End With

                .Add("itemname", MC_Translation.Items_Fields.ItemName)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 150
                End With
                .Add("storename", MC_Translation.Fields_Common_Use.StoreName)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 120
                End With
                .Add("qtyout", MC_Translation.Fields_Common_use.Qty)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 40
                    .FormatString = "{0:N2}"
                End With

                .Add("price", MC_Translation.InventoryVouchers.GridColumns.UnitPrice)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 40
                    .FormatString = "{0:N2}"
                End With

                .Add("docname", "مستند الحركة")
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 150
                End With
                .Add("remarks", MC_Translation.Fields_Common_use.Remarks)
                With .Item(.Count - 1)
                    .FieldName = .Name
                    .MinWidth = 200
                End With
            End With
            .DataSource = TBlData_.DefaultView
            .BestFitColumns()
        End With
    End Sub

    ''' <summary>
    ''' A lock button click loads the store balances for the row's item and switches to the add-lock
    ''' tab, where a store button finishes the lock.
    ''' </summary>
    Private Sub GrdOrdersHistory_CellClick(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles GrdOrdersHistory.CellClick
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 Then
            Select Case Me.GrdOrdersHistory.Columns(e.ColumnIndex).Name.ToLower
                Case "btnlockitem"
                    Me.Cursor = Cursors.WaitCursor
                    Dim drv As DataRow
                    Try
                        drv = GetSelectedDatarow(Me.GrdOrdersHistory)
                        LoadItemsBalancesOnScreen(drv("itemcode"), drv("itemname"))
                        'navigating
                        Me.RadPagesControl.SelectedPage = Me.TabAddNewLockItem
                    Catch ex As Exception
                        Dim Str As String = ex.ToString & " ::@" & Me.Name & ".GrdOrdersHistory.CellClick"
                        LogError(Str)
                        Connerror("")
                    Finally
                        Me.Cursor = Cursors.Arrow
                    End Try
            End Select
        End If
    End Sub
#End Region

    ''' <summary>
    ''' Keys stored in the TxtLockedItem_Filter entries and read back through GetCodex.
    ''' </summary>
    Public Enum EnumLockItemsFilter As Integer
        ShowActiveLockedItems = 0
        ShowExpiredLockedItems = 1
        ShowUnLockedItems = 2
    End Enum

    ''' <summary>
    ''' Keys of the history date combo; txtClientOrderHistory_DateFilter_SelectedIndexChanged turns
    ''' each one into a From/To range, and Custom also shows the date panel.
    ''' </summary>
    Public Enum EnumtxtClientOrderHistory_DateFilter As Integer
        Last30Days = 0
        Last90Days = 1
        last180Days = 2
        Last365Days = 3
        Custom = 4
    End Enum

End Class
