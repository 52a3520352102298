Imports System.Windows.Forms
Imports MC_Shared
Imports SoftexEngine
Imports SoftexEngine.SoftexCTLS2
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' The rules the screens' jobs rest on: checks that refuse, what a filter passes on, what
''' is kept between openings, and the grid helper RadGridViewEvents.
''' </summary>
<Collection("Lang")>
Public Class ScreenRuleTests

    ''' <summary>
    ''' With unique phones switched on, a save whose phone matches an existing client must be
    ''' refused. A save that asks for a route without choosing one must also be refused. Neither
    ''' refusal may close the form or write a row.
    ''' </summary>
    <Fact>
    Public Sub AddClient_RefusesADuplicatePhoneAndARouteNotChosen()
        StartSession()
        Dim K As String = CoreKey().ToString
        ' This first client takes phone "777" plus the key, so the second client typed below
        ' collides with it on its first save.
        InsertRow("clients", "Name", "First " & K, "Phone", "777" & K, "Status", 1, "Branch", -1)
        ' Setting the unique-phone setup key to "1" arms the duplicate check the first save runs
        ' into.
        SetSetupKey(SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_Phone), "1")
        SetSetupKey("Mnu_operation", "1")
        Try
            Using F As New AddClient With {.AskAgainAfterSave = False}, Boxes As New CoreDialogs
                Open(F)
                Ctl(Of TextBox)(F, "txtname").Text = "Second " & K
                Ctl(Of TextBox)(F, "txtphone").Text = "777" & K
                ' First save: the phone duplicates the one inserted above, so one message is
                ' expected here.
                Press(F, "BtnSave")
                ' Clearing the phone takes the duplicate out of play, so the second refusal can
                ' only come from the route box ticked next.
                Ctl(Of TextBox)(F, "txtphone").Text = ""
                Ctl(Of CheckBox)(F, "ChkAddToRoute").Checked = True
                Press(F, "BtnSave")
                ' The two messages are one per refused save. The form staying visible and no
                ' "Second" row in the table show that neither save went through.
                Assert.Equal(2, Boxes.Messages.Count)
                Assert.True(F.Visible)
                Assert.Equal(0, CInt(CoreSql("select count(*) from clients where name=@n", "@n", "Second " & K)))
            End Using
        Finally
            ' The unique-phone key is dropped in Finally so the other tests sharing this database
            ' do not inherit the duplicate check, even when an assertion above fails.
            DropSetupKey(SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Client_Unique_Phone))
        End Try
    End Sub

    <Fact>
    Public Sub SelectClient_AddsANewClientThroughAddClient()
        StartSession()
        ' The add button's visibility is asserted right after this grant is added.
        GrantedPermissions.Add(32)
        Dim K As String = CoreKey().ToString
        ' WhenOpen hooks the AddClient dialog that the add button opens. The handler fills only a
        ' name and saves, and Done counts how often it ran.
        Using F As New FrmSelectClient(), Boxes As New CoreDialogs, Add As New WhenOpen("AddClient", Sub(D)
                                                                                                           Ctl(Of TextBox)(D, "txtname").Text = "Walk-in " & K
                                                                                                           Press(D, "BtnSave")
                                                                                                       End Sub)
            Open(F)
            Assert.True(Ctl(Of Button)(F, "BtnAddNewClient").Visible)
            Press(F, "BtnAddNewClient")
            ' After one pass through AddClient, the picker reports a new client and hides itself.
            ' It stays enabled, and exactly one "Walk-in" row was written with no message shown.
            Assert.Equal(1, Add.Done)
            Assert.True(F.IsNewClientAdded)
            Assert.True(F.Enabled)
            Assert.False(F.Visible)
            Assert.Equal(1, CInt(CoreSql("select count(*) from clients where name=@n", "@n", "Walk-in " & K)))
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PickDoc_ListsOnlyTheVouchersOfTheDateRange()
        Dim K As String = CoreKey().ToString
        Dim Store As Integer = PickDocStore(K)
        ' Two vouchers in the same store: 501 dated today and 502 dated forty days back.
        InsertRow("Documents", "Code", 501, "Doctype", 4, "Store", Store, "Movedate", getdatex(Today), "Sidecode", 0, "Salesman", 0)
        InsertRow("Documents", "Code", 502, "Doctype", 4, "Store", Store, "Movedate", getdatex(Today.AddDays(-40)), "Sidecode", 0, "Salesman", 0)
        Using F As New FrmPickDoc(SystemEnums.EnumDocTypes.Sales_Invoice), Boxes As New CoreDialogs, Range As New WhenOpen("FrmGet2Values", Sub(D)
                                                                                                                                                  ' The range starts seven days ago. Only 501 is
                                                                                                                                                  ' inside it, since 502 is 40 days old and 40 > 7.
                                                                                                                                                  CType(D.Controls("DtFrom"), DateTimePicker).Value = Today.AddDays(-7)
                                                                                                                                                  CType(D.Controls("BtnOK"), Button).PerformClick()
                                                                                                                                              End Sub)
            Open(F)
            ' The store box is locked on the store PickDocStore made for this key, so vouchers of
            ' other stores stay out of the list.
            Ctl(Of ComboX2)(F, "txtstore").LockOnKey(Store)
            Press(F, "BtnFilterByDate")
            ' The grid's "code" column must hold only 501.
            Assert.Equal({501}, Ctl(Of DataGridView)(F, "Grd").Rows.Cast(Of DataGridViewRow).Select(Function(R) CInt(R.Cells("code").Value)).ToArray)
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub PickDoc_PicksAVoucherWithoutSalesmanOrParty()
        Dim K As String = CoreKey().ToString
        Dim Store As Integer = PickDocStore(K)
        ' Unlike 501 and 502, this voucher is inserted with no Sidecode or Salesman, and picking
        ' it must still work.
        Dim Doc As Integer = InsertRow("Documents", "Code", 601, "Doctype", 4, "Store", Store, "Movedate", getdatex(Today))
        ' Only OK is clicked, so the date dialog's own default range is used. The voucher dated
        ' today must fall inside it.
        Using F As New FrmPickDoc(SystemEnums.EnumDocTypes.Sales_Invoice), Boxes As New CoreDialogs, Range As New WhenOpen("FrmGet2Values", Sub(D) CType(D.Controls("BtnOK"), Button).PerformClick())
            Open(F)
            Ctl(Of ComboX2)(F, "txtstore").LockOnKey(Store)
            Press(F, "BtnFilterByDate")
            ' Clicking the select button in row 0 picks the voucher, hides the form and hands back
            ' its serial with salesman code 0.
            ClickCell(Ctl(Of DataGridView)(F, "Grd"), "btnselect", 0)
            Assert.False(F.Visible)
            Assert.Equal(Doc, F.SelectedDocSerial)
            Assert.Equal(0, F.SelectedSalesManCode)
        End Using
    End Sub

    <Fact>
    Public Sub FindItem_FiltersByTheGroupPickedInTheTree()
        StartSession()
        Dim K As String = CoreKey().ToString
        ' Two roots: Tools, with the child Drills under tree text "T key.1", and Paints under "P
        ' key".
        Dim Root As Integer = InsertRow("treegroups", "Name", "Tools " & K, "Father", 0, "Treetext", "T" & K)
        InsertRow("treegroups", "Name", "Drills " & K, "Father", Root, "Treetext", "T" & K & ".1")
        Dim Other As Integer = InsertRow("treegroups", "Name", "Paints " & K, "Father", 0, "Treetext", "P" & K)
        ' Drill sits under the Drills path and Brush under Paints, so filtering by Tools must keep
        ' only Drill.
        InsertRow("items", "Name", "Drill " & K, "Code", "D-" & K, "Status", 1, "Treetext", "T" & K & ".1")
        InsertRow("items", "Name", "Brush " & K, "Code", "R-" & K, "Status", 1, "Treetext", "P" & K)
        Touch("items")
        Using F As New FrmFindItem, Boxes As New CoreDialogs
            ' The items table is loaded into the form before it opens.
            F.LoadItems(OfflineStorageModule.GetItemsTbl())
            Open(F)
            ' Clicking Label5 brings up the group tree in list1. Root nodes are found by their
            ' Tag, which holds the group's serial.
            Raise(Ctl(Of Label)(F, "Label5"), "OnClick", EventArgs.Empty)
            Dim Groups As TreeView = Ctl(Of TreeView)(F, "list1")
            Dim Tools As TreeNode = Groups.Nodes.Cast(Of TreeNode).First(Function(N) CInt(N.Tag) = Root)
            ' A root node's text carries a count in parentheses after three spaces. Here it is
            ' one.
            Assert.Equal("Tools " & K & "   (1)", Tools.Text)
            Groups.SelectedNode = Tools
            ' Idle lets the selection's handlers run before the child count of Tools is checked.
            Idle()
            Assert.Equal(1, Tools.Nodes.Count)
            Shot(F, "FrmFindItem.Tree")
            ' Button2 applies the picked group, and column 2 of data1 holds the item name.
            Press(F, "Button2")
            Dim Names As String() = Ctl(Of DataGridView)(F, "data1").Rows.Cast(Of DataGridViewRow).Select(Function(R) CStr(R.Cells(2).Value)).ToArray
            Assert.Equal({"Drill " & K}, Names)
            Assert.Empty(Boxes.Messages)
        End Using
    End Sub

    <Fact>
    Public Sub TreeQuickSearch_RefusesANodeWithChildrenUnlessAllowed()
        StartSession()
        ' In Tree(), Assets (serial 1) has the children Cash and Bank.
        Using F As New FrmTreeQuickSearch(Tree()), Boxes As New CoreDialogs
            Open(F)
            Ctl(Of TextBox)(F, "txtname").Text = "Assets"
            Press(F, "BtnFind")
            ' Startx is reset so a refused save can be told from an accepted one. An accepted save
            ' of Assets leaves 1 in it.
            Startx = 0
            Press(F, "BtnSave")
            ' Refused: one message, and Startx is still 0.
            Assert.Single(Boxes.Messages)
            Assert.Equal(0, Startx)
            ' Once nodes with children are allowed, the same save puts Assets' serial 1 into
            ' Startx.
            F.AllowSelectionOfNodeWithChildren = True
            Press(F, "BtnSave")
            Assert.Equal(1, Startx)
        End Using
    End Sub

    <Fact>
    Public Sub TreeQuickSearch_GivesBackNoNodeWhenNothingMatches()
        StartSession()
        Using F As New FrmTreeQuickSearch(Tree())
            Open(F)
            ' No name in Tree() matches "Stock". Saving must leave Startx at 0 and the form open.
            Ctl(Of TextBox)(F, "txtname").Text = "Stock"
            Press(F, "BtnFind")
            Startx = 0
            Press(F, "BtnSave")
            Assert.Equal(0, Startx)
            Assert.True(F.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub DynamicRadGrid_PrintsOnlyTheRowsTheFilterRowPassesThroughElvaTra()
        StartSession()
        Dim Columns As New List(Of ColumnsSettings) From {New ColumnsSettings("name", "Client"), New ColumnsSettings("amount", "Amount")}
        Using F As New FrmDynamicRadGrid(New StandAloneGridFormOptions("Balances", Balances(), ShowAdvancedSearch_:=True, LstOfDisplayingColumns_:=Columns, PrintToTelerikReport_:=True)),
              Size As New WhenOpen("FrmChooseRepSize", Sub(D)
                                                           Ctl(Of RadioButton)(D, "chkA4").Checked = True
                                                           Press(D, "btnsave")
                                                       End Sub)
            Open(F)
            ' Ticking the advanced-search box shows the filter row. Idle lets that take effect.
            Ctl(Of CheckBox)(F, "chkAdvancesSearch").Checked = True
            Idle()
            Dim Shown As DataGridView = Ctl(Of RadGridView)(F, "Data1").Controls.OfType(Of DataGridView).First
            ' Row 0 of the inner grid is where "Nile" is typed into the name column.
            Shown.Rows(0).Cells("name").Value = "Nile"
            Idle()
            Press(F, "btnPrintReport")
            ' Single expects printing to have opened exactly one report viewer.
            Dim Viewer As FrmTelerikReportViewer = Application.OpenForms.OfType(Of FrmTelerikReportViewer).Single
            Try
                ' Every cell of the report grid is joined with "|" so one text holds all printed
                ' values.
                Dim Texts As String = String.Join("|", ReportGrid(Viewer).Rows.Cast(Of DataGridViewRow).SelectMany(Function(R) R.Cells.Cast(Of DataGridViewCell).Select(Function(C) Convert.ToString(C.Value))))
                ' "Nile Traders" passes the "Nile" filter and "Sea Port" does not, so the report
                ' holds only the filtered rows.
                Assert.Contains("Nile Traders", Texts)
                Assert.DoesNotContain("Sea Port", Texts)
            Finally
                ' The viewer is closed even on failure, so a later Single does not meet a leftover
                ' viewer.
                Viewer.Close()
            End Try
        End Using
    End Sub

    <Fact>
    Public Sub DynamicRadGrid_KeepsTheUsersColumnWidthsForTheNextOpening()
        StartSession()
        Dim Columns As New List(Of ColumnsSettings) From {New ColumnsSettings("name", "Client"), New ColumnsSettings("amount", "Amount")}
        ' A fresh key in the title keeps widths stored by earlier runs from applying.
        Dim Title As String = "Widths " & CoreKey()
        ' BestFitColumn_ is False so nothing recomputes the width between the two openings.
        Using F As New FrmDynamicRadGrid(New StandAloneGridFormOptions(Title, Balances(), LstOfDisplayingColumns_:=Columns, BestFitColumn_:=False, Scode_:=7))
            Open(F)
            Ctl(Of RadGridView)(F, "Data1").Columns("name").Width = 333
            ' Closing the form stores the user's 333.
            F.Close()
        End Using
        Using Same As New FrmDynamicRadGrid(New StandAloneGridFormOptions(Title, Balances(), LstOfDisplayingColumns_:=Columns, BestFitColumn_:=False, Scode_:=7)),
              Other As New FrmDynamicRadGrid(New StandAloneGridFormOptions(Title, Balances(), LstOfDisplayingColumns_:=Columns, BestFitColumn_:=False, Scode_:=8))
            Open(Same) : Open(Other)
            Assert.Equal(333, Ctl(Of RadGridView)(Same, "Data1").Columns("name").Width)
            ' Same title and Scode 7 gets 333 back, while Scode 8 gets the 80 the test expects
            ' when nothing is stored.
            Assert.Equal(80, Ctl(Of RadGridView)(Other, "Data1").Columns("name").Width)
        End Using
    End Sub

    <Fact>
    Public Sub RadGridViewEvents_FillsTheFreeWidthAndBestFitsOnlyTaggedColumnsAfterAnEdit()
        Using Host As New Form With {.Width = 700, .Height = 300}, Grid As New RadGridView With {.Dock = DockStyle.Fill}, Events As New RadGridViewEvents
            Host.Controls.Add(Grid)
            Grid.DataSource = Balances()
            Open(Host)
            ' The other columns get fixed widths, and only amount is tagged for best fit.
            Grid.Columns("serial").Width = 40 : Grid.Columns("branch").Width = 90 : Grid.Columns("amount").Width = 20
            Grid.Columns("amount").SetValue(ColumnProperties.TagProperty, "BestFit")
            Events.AddEventsToGrid(Grid, "name", AddResize:=True, BestFitcolumns:=True)
            ' Widening the host resizes the grid, which must stretch the name column into the free
            ' width.
            Host.Width = 800
            Idle()
            ' Each other column counts one pixel less than its width. For example, an 800-wide
            ' grid with a 30-wide row header gives 800 - 39 - 89 - 19 - 30 = 623.
            Dim Free As Integer = Grid.Width - (40 - 1) - (90 - 1) - (20 - 1) - Grid.TableElement.RowHeaderColumnWidth
            ' One pixel more comes off when a view definition is set, and the vertical scroll
            ' bar's width when it shows.
            If Grid.ViewDefinition IsNot Nothing Then Free -= 1
            If Grid.GridViewElement.TableElement.VScrollBar.Visibility = Telerik.WinControls.ElementVisibility.Visible Then Free -= Grid.GridViewElement.TableElement.VScrollBar.Size.Width
            ' The fill column never goes below 150.
            Assert.Equal(Math.Max(Free, 150), Grid.Columns("name").Width)
            Dim Cells As DataGridView = Grid.Controls.OfType(Of DataGridView).First
            ' Ending an edit in the untagged branch column leaves its 90.
            Raise(Cells, "OnCellEndEdit", New DataGridViewCellEventArgs(Grid.Columns("branch").Index, 0))
            Assert.Equal(90, Grid.Columns("branch").Width)
            ' Ending an edit in the tagged amount column best-fits it past its 20.
            Raise(Cells, "OnCellEndEdit", New DataGridViewCellEventArgs(Grid.Columns("amount").Index, 0))
            Assert.True(Grid.Columns("amount").Width > 20)
        End Using
    End Sub

    ''' <summary>Client balances in two branches.</summary>
    Private Shared Function Balances() As DataTable
        Dim T As New DataTable
        T.Columns.Add("serial", GetType(Integer)) : T.Columns.Add("branch", GetType(String))
        T.Columns.Add("name", GetType(String)) : T.Columns.Add("amount", GetType(Decimal))
        ' The three rows sit in two branches. "Nile Traders" and "Sea Port" are the names the
        ' filter test tells apart.
        T.Rows.Add(1, "Cairo", "Nile Traders", 1000D) : T.Rows.Add(2, "Cairo", "Delta Foods", 0D) : T.Rows.Add(3, "Alexandria", "Sea Port", 250.5D)
        Return T
    End Function

    ''' <summary>A small tree: Assets (Cash, Bank) and Liabilities.</summary>
    Private Shared Function Tree() As DataTable
        Dim T As New DataTable
        T.Columns.Add("serial", GetType(Integer)) : T.Columns.Add("name", GetType(String)) : T.Columns.Add("father", GetType(Integer))
        ' A father of 0 marks a root: Assets (1) holds Cash and Bank, and Liabilities stands
        ' alone.
        T.Rows.Add(1, "Assets", 0) : T.Rows.Add(2, "Cash", 1) : T.Rows.Add(3, "Bank", 1) : T.Rows.Add(4, "Liabilities", 0)
        Return T
    End Function

End Class
