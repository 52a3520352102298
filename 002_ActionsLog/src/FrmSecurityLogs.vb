' Shows logged actions in a grid and lets the user filter, inspect and export them. The
' constructor stores the filter context and builds the localized texts. The Load handler declares
' the columns of an in-memory table, seeds the lookup boxes, binds and styles the grid, and runs
' an immediate search when a parent action type is given. Each search clears and refills that same
' table through BusinessLogic.ViewData, then resolves action type and user names from lookup
' tables. The Clip column opens a menu for the details and raw data dialogs, and Save exports the
' grid to Excel with a temporary column of flattened raw data.
Imports System.IO
Imports System.Drawing.Printing
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Export
Imports Telerik.WinControls.UI.Export.ExcelML
Imports SoftexLangEngine
Imports SoftexEngine

Public Class FrmSecurityLogs

    ''' <summary>
    ''' True until the Load handler finishes. FillTable(True) relies on it to declare columns once,
    ''' and the VisibleChanged handler skips restoring saved settings while it is still True.
    ''' </summary>
    Private FirstTime As Boolean = True
    ''' <summary>
    ''' True while the search panel is at full height; lblFilter_Click flips it on every click.
    ''' </summary>
    Private IsFilterExpand As Boolean = True
    ''' <summary>
    ''' Load overwrites this with the designed panel height, so expanding restores the designed size
    ''' rather than 25.
    ''' </summary>
    Private SearchHeight As Integer = 25
    ''' <summary>
    ''' The grid's data source. Its columns are declared once, and its rows are cleared and refilled
    ''' on every search. FillTable also reads ActionType and scode from its rows, which are not
    ''' among the columns declared here.
    ''' </summary>
    Private Tablex As New DataTable
    ''' <summary>
    ''' ParentSerial restricts the action type list and sets the initial lock; a non-zero
    ''' ChildSerial is locked on instead of the parent.
    ''' </summary>
    Private ParentSerial, ChildSerial As Integer
    ''' <summary>
    ''' Passed through unchanged to ViewData on every search.
    ''' </summary>
    Private Sidecode As Integer = 0
    ''' <summary>
    ''' Serial/name table for the user list and for resolving UserName. When it is Nothing, both
    ''' steps are skipped.
    ''' </summary>
    Private UsersTbl As New DataTable
    ''' <summary>
    ''' When True, every action type is listed along with an "all" entry. When False, only the
    ''' ParentSerial branch is listed and ViewData gets True as its restriction argument.
    ''' </summary>
    Private EnableAllDataSearch As Boolean = True
    ''' <summary>
    ''' Zero-size, off-screen button used as the form's CancelButton, so Escape routes to
    ''' btnexit_Click.
    ''' </summary>
    Private NewExitBtn As New Button
    ''' <summary>
    ''' Created in buildCode from the constructor. Load, StyleGrid and the menu handlers all call
    ''' GetText on it, so it must exist before the form loads.
    ''' </summary>
    Private re As ResourcesEngine
    ''' <summary>
    ''' Holds the image a button showed before MouseDown so MouseUp can put it back; both buttons
    ''' share it.
    ''' </summary>
    Private LastImage As Image



    'Param_ Constructor: _UsersTbl = Users Serial/Names Table
    Public Sub New(ByVal _UsersTbl As DataTable, Optional ByVal ParentSerial_ As Integer = 0, Optional ByVal Sidecode_ As Integer = 0, Optional ByVal Title As String = "", Optional ByVal EnableAllDataSearch_ As Boolean = True, Optional ByVal LockOn_ChildSerial_ As Integer = 0)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' InitializeComponent has already run, so lblTitle exists for the title and buildCode can
        ' read control names.
        ParentSerial = ParentSerial_
        ChildSerial = LockOn_ChildSerial_
        Sidecode = Sidecode_
        UsersTbl = _UsersTbl
        EnableAllDataSearch = EnableAllDataSearch_

        ' A blank or whitespace-only Title keeps the designer's title text.
        If Title.Trim.Length <> 0 Then
            Me.lblTitle.Text = Title
        End If


        ' Creates re; every later GetText call depends on this step.
        buildCode()
    End Sub


    Private Sub lblFilter_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lblFilter.Click
        ' Collapsing sets a fixed 25-pixel height with a down arrow; expanding restores
        ' SearchHeight with an up arrow.
        If IsFilterExpand = True Then
            Me.lblFilter.Image = My.Resources.down3
            PanelSearch.Height = 25
        Else
            Me.lblFilter.Image = My.Resources.up3
            PanelSearch.Height = SearchHeight
        End If
        IsFilterExpand = Not IsFilterExpand
    End Sub


    Private Sub txtUser_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtUser.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtUser
            ' The user list loads lazily on first focus. This handler does not set IsListLoaded
            ' itself.
            If .IsListLoaded = False Then
                If Not IsNothing(UsersTbl) Then
                    .LoadData(UsersTbl.DefaultView, .Text, 0)
                End If
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub


    ''' <summary>
    ''' Fills the action type box from actionTypeTbl as a two-level list. Each root row (Parent = 0)
    ''' is followed at once by its children, indented with six spaces, so children sit under their
    ''' parent whatever the table order. For example, roots 1 and 2 plus child 5 of root 1 give: 1,
    ''' "      5", 2.
    ''' </summary>
    Private Sub LoadActions()
        If EnableAllDataSearch Then
            With txtActionType
                If Not IsNothing(Initilization.actionTypeTbl) Then
                    For Each X As DataRow In Initilization.actionTypeTbl.Rows
                        If X("Parent") = 0 Then
                            .AddItem(X("name"), X("serial"))
                            For Each Child As DataRow In Initilization.actionTypeTbl.Rows
                                If Child("parent") = X("serial") Then
                                    .AddItem("      " & Child("name"), Child("serial"))
                                End If
                            Next
                        End If
                    Next
                    ' Set only when the table exists; otherwise the box stays empty and unflagged.
                    .IsListLoaded = True
                End If
            End With

        Else
            With txtActionType
                If Not IsNothing(Initilization.actionTypeTbl) Then
                    For Each X As DataRow In Initilization.actionTypeTbl.Rows
                        ' Restricted mode: only the root whose serial equals ParentSerial is
                        ' taken. If no root matches (for example ParentSerial = 0), nothing is
                        ' added but the list is still flagged as loaded.
                        If X("Parent") = 0 And X("serial") = ParentSerial Then
                            .AddItem(X("name"), X("serial"))
                            For Each Child As DataRow In Initilization.actionTypeTbl.Rows
                                If Child("parent") = X("serial") Then
                                    .AddItem("      " & Child("name"), Child("serial"))
                                End If
                            Next
                            ' Stops scanning once the matching root and its children have been
                            ' added.
                            Exit For
                        End If
                    Next
                    .IsListLoaded = True
                End If
            End With
        End If
    End Sub


    Private Sub txtActionType_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles txtActionType.Enter
        Me.Cursor = Cursors.WaitCursor
        With txtActionType
            ' The flag keeps a second focus from appending the same items again. When Load has
            ' already called LoadActions for a ParentSerial, the box is not reloaded here.
            If .IsListLoaded = False Then
                LoadActions()
                .IsListLoaded = True
            End If
        End With
        Me.Cursor = Cursors.Arrow
    End Sub

    Private Sub FrmRadSecurityLogs_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' so this button always have the right to close this panel
        With NewExitBtn
            .Width = 0
            .Height = 0
            .Left = -100
        End With
        ' Added to toppanel so the hidden button is part of the form and can act as CancelButton.
        Me.toppanel.Controls.Add(NewExitBtn)
        Me.toppanel.SendToBack()
        AddHandler NewExitBtn.Click, AddressOf btnexit_Click
        Me.CancelButton = NewExitBtn

        ' Paints Panelx with a two-colour gradient through the Paint event.
        Dim gd As New SoftexEngine.GDI.CustomGradiant
        With gd
            .Color1 = System.Drawing.Color.FromArgb(255, 250, 216)
            .Color2 = System.Drawing.Color.FromArgb(255, 215, 105)
            AddHandler Panelx.Paint, AddressOf .CustomGradiant
        End With

        ' Captured before any collapse so the expanded height is the designed one.
        SearchHeight = PanelSearch.Height
        Me.Cursor = Cursors.WaitCursor
        ' On the first load this only declares the table's columns; no data is queried here.
        FillTable(FirstTime)


        If FirstTime = True Then

            ' The "all" entry uses key 0 and is offered only in full search mode, where the list
            ' is not limited to one parent branch.
            If EnableAllDataSearch = True Then
                With txtActionType
                    .AddItem(re.GetText(Me.txtActionType.Name, ResourcesEngine.TextType.Initial), 0)
                    .LockOnKey(0)
                End With
            End If

            With txtUser
                .AddItem(re.GetText(Me.txtUser.Name, ResourcesEngine.TextType.Initial), 0)
                .LockOnKey(0)
            End With

            ' Must follow FillTable(True), because StyleGrid binds Tablex and configures its
            ' columns by name.
            StyleGrid()
            ' With a parent given, the list is loaded eagerly so LockOnKey can find the key; a
            ' child serial wins over the parent. The search then runs directly, without
            ' ValidateSearch.
            If ParentSerial <> 0 Then
                LoadActions()
                If ChildSerial = 0 Then
                    Me.txtActionType.LockOnKey(ParentSerial)
                Else
                    Me.txtActionType.LockOnKey(ChildSerial)
                End If
                FillTable(False)
            End If

            FirstTime = False
        End If
        Me.Cursor = Cursors.Arrow
    End Sub


    Private Sub btnSearch_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSearch.Click
        ' Invalid ranges stop here before any cursor change or query.
        If Not ValidateSearch() Then Exit Sub
        Me.Cursor = Cursors.WaitCursor
        FillTable()
        Me.Cursor = Cursors.Arrow
    End Sub


    Private Function ValidateSearch() As Boolean
        ' From later than To is rejected first; both failures show the same localized message.
        If txtFrom.Value > txtTo.Value Then
            SoftexEngine.Connerror(CustomTranslation.DatesValidationError())
            Return False
        End If
        ' The getdatex difference may be at most 45. A difference of 45 passes, while 46 shows the
        ' error and returns False.
        If getdatex(txtTo.Value) - getdatex(txtFrom.Value) > 45 Then
            SoftexEngine.Connerror(CustomTranslation.DatesValidationError())
            Return False
        End If
        Return True
    End Function


    ''' <summary>
    ''' Puts the clip image into every row after each load; AcceptChanges stops these writes from
    ''' marking rows as modified.
    ''' </summary>
    Public Sub addImage()
        For Each row As DataRow In Tablex.Rows
            row("Clip") = My.Resources.clip
        Next
        Tablex.AcceptChanges()
    End Sub
    
    Private Sub ChkAdvancedSearch_ToggleStateChanged(ByVal sender As Object, ByVal args As Telerik.WinControls.UI.StateChangedEventArgs) Handles ChkAdvancedSearch.ToggleStateChanged
        Me.Cursor = Cursors.WaitCursor
        ' Shows or hides the grid's per-column filter row, then refits column widths.
        GRD.EnableFiltering = ChkAdvancedSearch.Checked
        GRD.BestFitColumns()
        Me.Cursor = Cursors.Arrow
    End Sub



    Private Sub FillTable(Optional ByVal First As Boolean = False)
        ' Declares the schema once. StyleGrid, the menu handlers and the export all address these
        ' columns by name.
        If First Then
            With Tablex.Columns
                .Add("Clip", GetType(System.Drawing.Image))
                .Add("Serial", GetType(Integer))
                .Add("ActionTypeName", GetType(String))
                .Add("Description", GetType(String))
                .Add("UserName", GetType(String))
                .Add("ServerNow", GetType(DateTime))
                .Add("RawData", GetType(Byte()))
                .Add("RawDataType", GetType(Integer))
                .Add("Details", GetType(Byte()))
                .Add("transid", GetType(Integer))
            End With
            Tablex.AcceptChanges()
        Else
            ' BeginUpdate and EndUpdate bracket the clear and refill so the grid does not redraw
            ' for each row. Errors inside are caught, so EndUpdate is still reached.
            GRD.BeginUpdate()
            Tablex.Rows.Clear()
            Using BL As New BusinessLogic
                Try
                    ' Passes the selected action type and user codes (0 for "all"), the inverse of
                    ' EnableAllDataSearch, the date range, the description text, Sidecode and the
                    ' maximum result count.
                    BL.ViewData(Tablex, txtActionType.GetCodex(), txtUser.GetCodex(), IIf(EnableAllDataSearch = True, False, True), getdatex(txtFrom.Value), getdatex(txtTo.Value), txtDesc.Text, Sidecode, txtMaxResultsCount.Value)
                    ' Names are resolved only when rows came back; an empty result leaves the grid
                    ' empty.
                    If Tablex.Rows.Count > 0 Then
                        Me.GRD.Focus()
                        addImage()
                        If Not IsNothing(Initilization.actionTypeTbl) Then
                            For Each row As DataRow In Tablex.Rows
                                With row
                                    ' Fills the display column by looking up the row's ActionType
                                    ' serial in actionTypeTbl.
                                    .Item("ActionTypeName") = GetDataBySerial(.Item("ActionType"), Initilization.actionTypeTbl, "name")
                                End With
                            Next

                        End If
                        If Not IsNothing(UsersTbl) Then
                            For Each row As DataRow In Tablex.Rows
                                With row
                                    .Item("UserName") = GetDataBySerial(.Item("scode"), UsersTbl, "name")
                                End With
                            Next
                        End If
                    End If
                Catch ex As Exception
                    ' Failures are logged and a generic error is shown; rows cleared earlier stay
                    ' cleared.
                    LogError(ex.ToString)
                    Connerror("")
                End Try
            End Using
            ' Commits the filled values so the table starts with no pending changes.
            Tablex.AcceptChanges()
            GRD.EndUpdate()
        End If
        ' Runs in both branches, so widths fit the declared but empty columns as well as loaded
        ' data.
        GRD.BestFitColumns()
    End Sub


    Private Sub StyleGrid()
        ' Each configured column is moved to the position Gri.index gives at that moment, so the
        ' order of the blocks below sets the column order.
        Dim Gri As New SoftexEngine.GridStyleCounter
        With GRD()
            ' The binding must come first, since the columns configured below are generated from
            ' Tablex.
            .DataSource = Tablex
            Call GlobalFunctions.GetGridViewStyle(GRD, False, True, False)

            ' An image-only column, so it is narrow, fixed in width and unsortable.
            With .Columns("Clip")
                .HeaderText = ""
                .ImageLayout = ImageLayout.Center
                .Width = 30
                .SortOrder = RadSortOrder.None
                .AllowResize = False
                GRD.Columns.Move(.Index, Gri.index)
            End With


            With .Columns("ActionTypeName")
                .HeaderText = re.GetText("ActionTypeName", ResourcesEngine.TextType.Field)
                GRD.Columns.Move(.Index, Gri.index)
            End With


            With .Columns("Description")
                .HeaderText = re.GetText("Description", ResourcesEngine.TextType.Field)
                .WrapText = True
                .Width = 400
                ' Exported as text so Excel keeps long descriptions as they are.
                .ExcelExportType = DisplayFormatType.Text
                GRD.Columns.Move(.Index, Gri.index)

            End With


            With .Columns("UserName")
                .HeaderText = re.GetText("UserName", ResourcesEngine.TextType.Field)
                GRD.Columns.Move(.Index, Gri.index)
            End With


            With .Columns("transid")
                .HeaderText = "#"
                GRD.Columns.Move(.Index, Gri.index)
                .MinWidth = 50
            End With

            With .Columns("ServerNow")
                .HeaderText = re.GetText("ServerNow", ResourcesEngine.TextType.Field)
                ' The display format and the Excel export format are kept the same.
                .FormatString = ("{0:dd/MM/yyyy HH:mm}")
                .ExcelExportType = DisplayFormatType.ShortDateTime
                .ExcelExportFormatString = "dd/MM/yyyy HH:mm"
                .TextAlignment = ContentAlignment.MiddleCenter
                GRD.Columns.Move(.Index, Gri.index)
            End With

            ' These hidden columns carry payloads read by the menu handlers and by the export.
            .Columns("Serial").IsVisible = False
            .Columns("RawData").IsVisible = False
            .Columns("RawDataType").IsVisible = False
            .Columns("Details").IsVisible = False

        End With
    End Sub


    Private Sub MenuViewDetails_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewDetails.Click

        ' Works on the current row. A DBNull Details cell shows the localized text registered
        ' under Msg.DetailsError.
        Dim thisrow As GridViewRowInfo = GRD.CurrentRow
        If Not IsDBNull(thisrow.Cells("Details").Value) Then
            Using DetailsForm As New FrmSecurityDetails(thisrow.Cells("Details").Value)
                DetailsForm.ShowDialog()
            End Using
        Else
            Call SoftexLangEngine.GlobalFunctions.ShowTextMsg(re.GetText(CInt(Msg.DetailsError), SoftexLangEngine.ResourcesEngine.TextType.Field), False, False, Nothing)
        End If
    End Sub


    Private Sub MenuViewData_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuViewData.Click
        Dim thisrow As GridViewRowInfo = GRD.CurrentRow
        If Not IsDBNull(thisrow.Cells("RawData").Value) Then
            ' RawDataType is passed with the bytes so the dialog can interpret them; a DBNull cell
            ' shows the Msg.RawDataError text instead.
            Using RawDataForm As New FrmSecurityRawData(thisrow.Cells("RawData").Value, CInt(thisrow.Cells("RawDataType").Value))
                RawDataForm.ShowDialog()
            End Using
        Else
            Call SoftexLangEngine.GlobalFunctions.ShowTextMsg(re.GetText(CInt(Msg.RawDataError), SoftexLangEngine.ResourcesEngine.TextType.Field), False, False, Nothing)
        End If
    End Sub


    Private Sub GRD_CellClick(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.GridViewCellEventArgs) Handles GRD.CellClick
        ' Header clicks (index -1) are ignored. Only the Clip column opens Strip1 at the mouse
        ' position, and its items then act on GRD.CurrentRow.
        If e.RowIndex > -1 And e.ColumnIndex > -1 Then
            Dim cellname As String = GRD.Columns(e.ColumnIndex).Name
            Select Case cellname
                Case "Clip"
                    Strip1.Show(System.Windows.Forms.Cursor.Position, Strip1.DefaultDropDownDirection)
            End Select
        End If
    End Sub


    Private Sub exporter_ExcelCellFormatting(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.Export.ExcelML.ExcelCellFormattingEventArgs)
        ' GridRowIndex -1 is the header row. Its captions are replaced with fixed English texts
        ' whatever the UI language, including the temporary DynamicDetailsStr column added in
        ' btnSave_Click.
        If e.GridRowIndex = -1 Then
            Dim cellElement As DataElement = e.ExcelCellElement.Data

            Select Case e.GridCellInfo.ColumnInfo.Name
                Case "ActionTypeName"
                    cellElement.DataItem = "Action Type"
                Case "UserName"
                    cellElement.DataItem = "UserName"
                Case "ServerNow"
                    cellElement.DataItem = "Creation Date"
                Case "Description"
                    cellElement.DataItem = "Description"
                    e.ExcelStyleElement.AlignmentElement.WrapText = True
                Case "DynamicDetailsStr"
                    cellElement.DataItem = "Raw Data"
                    e.ExcelStyleElement.AlignmentElement.WrapText = True

            End Select
        ElseIf e.GridColumnIndex > -1 Then
            ' Data cells get a white background in the exported sheet.
            e.ExcelStyleElement.InteriorStyle.Color = System.Drawing.Color.White
        End If

    End Sub


    Private Sub exporter_ExcelTableCreated(ByVal sender As Object, ByVal e As Telerik.WinControls.UI.Export.ExcelML.ExcelTableCreatedEventArgs)
        ' Only the first sheet gets a 48-high title row with lblTitle's text in bold white on
        ' steel blue.
        If e.SheetIndex = 0 Then
            Dim exporterView As ExportToExcelML = CType(sender, ExportToExcelML)
            Dim tableElement As TableElement = e.ExcelTableElement
            'Add title
            Dim rowStyle As SingleStyleElement = exporterView.AddCustomExcelRow(tableElement, 48, lblTitle.Text)
            rowStyle.AlignmentElement.HorizontalAlignment = HorizontalAlignmentType.Center
            rowStyle.AlignmentElement.VerticalAlignment = VerticalAlignmentType.Center
            rowStyle.InteriorStyle.Pattern = InteriorPatternType.Solid
            rowStyle.InteriorStyle.Color = System.Drawing.Color.SteelBlue
            rowStyle.FontStyle.Color = System.Drawing.Color.White
            rowStyle.FontStyle.Bold = True
            rowStyle.FontStyle.Size = 12

        End If
    End Sub


    Private Sub btnexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexit.Click
        Me.Close()
    End Sub


    Private Sub buildCode()

        ' The resource set is keyed by form name, assembly name and assembly version.
        re = New SoftexLangEngine.ResourcesEngine(Me.Name, _
                                                  System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, _
                                                  System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
        'call the builder
        If re.StartBuild = True Then

            ' Texts are registered only when StartBuild returns True. The English branch covers
            ' column headers, the two messages and the two "all" entries; the Arabic branch also
            ' covers labels, menu items and access keys.
            Select Case SoftexEngine.Lang
                Case Enums.SoftexLanguages.English
                    re.BuildText("ActionTypeName", ResourcesEngine.TextType.Field, "Action Type", "")
                    re.BuildText("Description", ResourcesEngine.TextType.Field, "Description", "")
                    re.BuildText("UserName", ResourcesEngine.TextType.Field, "User Name", "")
                    re.BuildText("ServerNow", ResourcesEngine.TextType.Field, "Creation Date", "")

                    ' Msg values become integer keys, matching the GetText calls in the menu
                    ' handlers.
                    re.BuildText(CInt(Msg.RawDataError), ResourcesEngine.TextType.Field, "There are no Raw Data available", "")
                    re.BuildText(CInt(Msg.DetailsError), ResourcesEngine.TextType.Field, "There are no Details available", "")

                    ' Initial-type texts keyed by control name; Load reads them back for the key-0
                    ' "all" entries.
                    re.BuildText(txtActionType.Name, ResourcesEngine.TextType.Initial, "All Action Types", "")
                    re.BuildText(txtUser.Name, ResourcesEngine.TextType.Initial, "All Users", "")
                Case Enums.SoftexLanguages.Arabic
                    re.BuildText("ActionTypeName", ResourcesEngine.TextType.Field, "نوع الحدث", "")
                    re.BuildText("Description", ResourcesEngine.TextType.Field, "الوصف", "")
                    re.BuildText("UserName", ResourcesEngine.TextType.Field, "المستخدم", "")
                    re.BuildText("ServerNow", ResourcesEngine.TextType.Field, "تاريخ التسجيل", "")

                    re.BuildText(CInt(Msg.RawDataError), ResourcesEngine.TextType.Field, "لا توجد بيانات غير منسقة", "")
                    re.BuildText(CInt(Msg.DetailsError), ResourcesEngine.TextType.Field, "لا توجد بيانات منسقة", "")

                    re.BuildText(lblTitle.Name, ResourcesEngine.TextType.label, "بيانات الأحداث", "")

                    re.BuildText(Me.btnSearch.Name, ResourcesEngine.TextType.label, "بحث", "")

                    re.BuildText(Me.lblDesc.Name, ResourcesEngine.TextType.label, "الوصف", "")

                    re.BuildText(Me.lblUser.Name, ResourcesEngine.TextType.label, "إسم المستخدم", "")
                    re.BuildText(Me.lblUser.Name, ResourcesEngine.TextType.label, "إسم المستخدم", "")

                    re.BuildText(Me.lblActionType.Name, ResourcesEngine.TextType.label, "نوع الحدث", "")
                    re.BuildText(Me.lblActionType.Name, ResourcesEngine.TextType.label, "نوع الحدث", "")

                    re.BuildText(Me.lblTo.Name, ResourcesEngine.TextType.label, "إلى", "")
                    re.BuildText(Me.lblFrom.Name, ResourcesEngine.TextType.label, "من", "")

                    re.BuildText(Me.lblFilter.Name, ResourcesEngine.TextType.label, "إختيارات البحث", "")

                    re.BuildText(Me.MenuViewDetails.Name, ResourcesEngine.TextType.label, "مشاهدة بيانات منسقه", "")
                    re.BuildText(Me.MenuViewData.Name, ResourcesEngine.TextType.label, "مشاهدة بيانات غير منسقه", "")

                    re.BuildText(Me.btnexit.Name, ResourcesEngine.TextType.AccsessKey, "خروج = ESC", "")
                    re.BuildText(Me.btnSave.Name, ResourcesEngine.TextType.AccsessKey, "حفظ البيانات = F2", "")

                    re.BuildText(txtActionType.Name, ResourcesEngine.TextType.Initial, "جميع أنواع الحدث", "")
                    re.BuildText(txtUser.Name, ResourcesEngine.TextType.Initial, "جميع المستخدمين", "")

            End Select

            ' Closes the build opened by StartBuild.
            re.EndBuild()
        End If

        ' Strip1 is listed so MirrorText also covers the context menu along with the form and
        ' ToolTip1.
        Dim listofMenu As New List(Of ContextMenuStrip)
        listofMenu.Add(Strip1)

        Using multipli As New Mirror(Me.Name, Initilization.DefaultLang, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString())
            multipli.MirrorText(Me, ToolTip1, listofMenu, Nothing, Nothing)
        End Using
    End Sub


    Private Sub btnSave_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.MouseEnter
        btnSave.Image = My.Resources.save_over
    End Sub


    Private Sub btnSave_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnSave.MouseLeave
        btnSave.Image = My.Resources.save
    End Sub


    Private Sub btnexit_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnexit.MouseEnter
        btnexit.Image = My.Resources.exit_hover
        ' flipImage is reapplied after every swap because each swap assigns the plain resource
        ' image.
        SoftexLangEngine.GlobalFunctions.flipImage(btnexit, Initilization.DefaultLang)
    End Sub


    Private Sub btnexit_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnexit.MouseLeave
        btnexit.Image = My.Resources._exit
        SoftexLangEngine.GlobalFunctions.flipImage(btnexit, Initilization.DefaultLang)
    End Sub

    ''' <summary>
    ''' MouseDown remembers the current (hover) image and shows the pressed image; MouseUp restores
    ''' the remembered one.
    ''' </summary>
    Private Sub MouseClickedonMenuButton(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnSave.MouseDown, btnexit.MouseDown
        Dim bt As String = CType(sender, Control).Name
        Select Case bt
            Case btnSave.Name
                LastImage = btnSave.Image
                btnSave.Image = My.Resources.save_down
            Case btnexit.Name
                LastImage = btnexit.Image
                btnexit.Image = My.Resources.exit_click
                SoftexLangEngine.GlobalFunctions.flipImage(btnexit, Initilization.DefaultLang)
        End Select
    End Sub

    Private Sub MouseUponMenuButton(ByVal sender As Object, ByVal e As MouseEventArgs) Handles btnSave.MouseUp, btnexit.MouseUp
        Dim bt As String = CType(sender, Control).Name
        Select Case bt
            Case btnSave.Name
                btnSave.Image = LastImage
            Case "btnexit"
                btnexit.Image = LastImage
        End Select
    End Sub

    

    Private Sub FrmRadSecurityLogs_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' Restores saved text box values only after the first load has completed.
        If Me.Visible = True Then
            If FirstTime = False Then
                Dim lastsetting As New SoftexEngine.FormSettings
                With lastsetting
                    .FormPosition = False
                    .FormSize = False
                    .TextBoxes = True
                    .LoadtoForm(Me)
                End With
                FirstTime = False
            End If
        End If
    End Sub

    Private Sub FrmRadSecurityLogs_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        ' Saves text box values only, not position or size; VisibleChanged loads them back.
        Dim setting As New SoftexEngine.FormSettings
        With setting
            .FormPosition = False
            .FormSize = False
            .TextBoxes = True
            .SaveForm(Me)
        End With

    End Sub


    Private Sub btnSave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnSave.Click
        Me.Cursor = Cursors.WaitCursor
        ' With no rows there is nothing to export, so a message is shown instead.
        If GRD.Rows.Count > 0 Then
            Using dlg As New SaveFileDialog()
                dlg.Filter = "Excel Files (*.xls)|*.xls"
                If dlg.ShowDialog() = Windows.Forms.DialogResult.OK Then
                    ' Lets pending paint messages run after the file dialog closes, before the
                    ' export begins.
                    Application.DoEvents()
                    Me.Cursor = Cursors.WaitCursor
                    GRD.BeginUpdate()
                    ' A temporary column that holds flattened raw data for the export; Finally
                    ' removes it again.
                    GRD.Columns.Add("DynamicDetailsStr", "Detials")
                    Dim Details As New System.Text.StringBuilder()
                    For Each row As GridViewRowInfo In GRD.Rows
                        ' Skips rows with a null, DBNull or blank RawData value; only DataRow and
                        ' DataTable payloads get a details text.
                        If Not IsNothing(row.Cells("RawData").Value) AndAlso Not IsDBNull(row.Cells("RawData").Value) AndAlso row.Cells("RawData").Value.ToString().Trim.Length > 0 Then

                            Select Case CInt(row.Cells("RawDataType").Value)
                                Case GlobalFunctions.EnumRawDataType.DataRow, GlobalFunctions.EnumRawDataType.DataTable
                                Case Else
                                    Continue For
                            End Select
                            ' One StringBuilder is shared by all rows; GetDetails resets it on
                            ' each call.
                            row.Cells("DynamicDetailsStr").Value = GetDetails(Details, row.Cells("rawdata").Value, CInt(row.Cells("RawDataType").Value))
                        End If
                    Next
                    GRD.BestFitColumns()
                    Dim exporter As New ExportToExcelML(GRD)
                    ' Carries the grid's visual formatting into the file.
                    exporter.ExportVisualSettings = True

                    Try

                        ' The handlers set header captions and add the title row while RunExport
                        ' writes the file.
                        AddHandler exporter.ExcelCellFormatting, AddressOf exporter_ExcelCellFormatting
                        AddHandler exporter.ExcelTableCreated, AddressOf exporter_ExcelTableCreated

                        exporter.RunExport(dlg.FileName)

                        MsgBox("Data Exported Successfully . . .")

                    Catch ex As Exception
                        LogError(ex.ToString)
                        Connerror("")
                    Finally
                        ' Runs on success or failure, so the grid returns to its normal columns
                        ' and leaves update mode.
                        GRD.Columns.Remove("DynamicDetailsStr")
                        GRD.BestFitColumns()
                        GRD.EndUpdate()
                    End Try
                End If
            End Using
        Else
            MsgBox("There Is No Data To Save", MsgBoxStyle.Exclamation)
        End If

        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Turns a serialized payload into text. For DataRow and DataTable types the bytes are
    ''' deserialized into RawDataClass; a failure is logged and leaves the default instance.
    ''' </summary>
    Private Function GetDetails(ByVal Str As System.Text.StringBuilder, ByVal RawData() As Byte, ByVal RawDataType As GlobalFunctions.EnumRawDataType) As String
        Dim OData As New RawDataClass()
        Select Case RawDataType
            Case GlobalFunctions.EnumRawDataType.DataRow, GlobalFunctions.EnumRawDataType.DataTable
                Try
                    Using SerializeClas As New SerializeClass
                        Using Mem As New IO.MemoryStream(RawData)
                            OData = CType(SerializeClas.deserializeFunction(Mem), RawDataClass)
                            Mem.Close()
                        End Using
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                End Try
        End Select
        ' Clears the shared builder so text from the previous row does not carry over.
        Str.Length = 0
        If Not IsNothing(OData.obj) Then
            ' Only a DataTable payload produces text; any other object, or a failed
            ' deserialization, returns an empty string.
            If TypeOf OData.obj Is DataTable Then
                For Each Row As DataRow In CType(OData.obj, DataTable).Rows
                    For Each Col As DataColumn In CType(OData.obj, DataTable).Columns
                        If Str.Length <> 0 Then
                            Str.Append(Environment.NewLine)
                        End If
                        ' Writes one line per column and closes each row with a separator. For
                        ' columns Id and Name and rows (1, A) and (2, B), the result is the lines
                        ' "Id: 1", "Name: A", "**********", "Id: 2", "Name: B", "**********".
                        Str.Append(Col.ColumnName).Append(": ").Append(Row(Col.ColumnName))
                    Next
                    Str.Append(Environment.NewLine).Append("**********")
                Next
            End If
        End If
        Return Str.ToString()
    End Function

    ''' <summary>
    ''' Values 0 and 1 serve as integer resource keys for the two "no data" messages.
    ''' </summary>
    Private Enum Msg As Integer
        RawDataError
        DetailsError
    End Enum

    Public class CustomTranslation
        ''' <summary>
        ''' Picks the date-range message by current language, with a generic English text for any
        ''' other language.
        ''' </summary>
        Public shared Function DatesValidationError() As String
            Select Case SoftexEngine.Lang
                Case Enums.SoftexLanguages.Arabic
                    Return "برجاء مراجعة التواريخ ، لا يمكن عرض أكثر من تفاصيل 45 يوم ... "
                Case Enums.SoftexLanguages.English
                    Return "Please Check Date Range, Selected Interval must be logical and cannot Exceed 45 days in one Search ..."
                Case Else
                    Return "Date Validation Error"
            End Select
        End Function
    End class

End Class
