' Shows a caller-supplied DataTable in a read-only Telerik grid, set up by a
' StandAloneGridFormOptions object passed to the constructor, and lets the user export it to an
' ExcelML file or send it to a Telerik report. Construction stores the options, renames the form
' after the title and builds translated texts. Load then binds and styles the grid through
' StyleData1, which applies column settings, grouping and a summary row. SaveData and the print
' button use the grid as shown; when advanced search is on, the print path first copies only the
' rows left by filtering into a new grid. Grid styles are loaded on Load and saved on close under
' the same Scode.
Imports Telerik.WinControls.UI
Imports Telerik.WinControls.UI.Export
Imports Telerik.WinControls.UI.Export.ExcelML
Imports Telerik.WinControls
Imports Telerik.WinControls.Data
Imports SoftexEngine

Public Class FrmDynamicRadGrid
    ''' <summary>
    ''' Options for the whole form. When they are Nothing the grid stays unbound, since Load, cell
    ''' formatting and FormClosed each check for that first.
    ''' </summary>
    Private FrmSettings As StandAloneGridFormOptions = Nothing
    ''' <summary>
    ''' Grouped columns collected when the print button is clicked and passed to the report. The
    ''' list is reset to Nothing on each print, so an ungrouped grid sends Nothing.
    ''' </summary>
    Private ReportGrouping As List(Of ElvaTra.RepColumns) = Nothing
    ''' <summary>
    ''' Keys for message texts. CStr turns each value into its number as text ("0", "1", "2"), and
    ''' that same key is used when TranslateText builds the text and when it is read back.
    ''' </summary>
    Private Enum msgs
        SavedSuccessfully = 0
        NoDataToSave = 1
        NoDataToCreateReport = 2
    End Enum


    ''' <summary>
    ''' Text lookup created in TranslateText from the constructor. SaveData, the print button and
    ''' AddSummaryRow all read from it, so it exists before any of them can run.
    ''' </summary>
    Private re As SoftexLangEngine.ResourcesEngine
    Public Sub New(ByVal FrmSettings_ As StandAloneGridFormOptions)
        InitializeComponent()
        Me.FrmSettings = FrmSettings_
        ' The title is appended before TranslateText runs because the resource engine and the
        ' mirror are both keyed on Me.Name. Each title therefore gets its own text set; for
        ' example, a form named X with title Sales becomes X.Sales.
        If Not IsNothing(FrmSettings_) Then Me.Name = Me.Name + "." + FrmSettings_.FrmTitle
        Translatetext()
    End Sub

    Private Sub StandAloneGridForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A wait cursor is shown and the form is disabled while the grid is bound and styled.
        ' DoEvents lets the cursor change paint before the work starts.
        Cursor.Current = Cursors.WaitCursor
        Application.DoEvents()
        Me.Enabled = False
        Me.HideAllButSaveBtn()
        ' With no options or no data table, all setup is skipped and the form opens with an empty
        ' grid, but it is still re-enabled below.
        If Not IsNothing(FrmSettings) AndAlso Not IsNothing(FrmSettings.GridDataSource) Then
            With FrmSettings
                Me.lbltitle.Text = .FrmTitle
                Me.btnsave.Visible = .ExportToExcelFile

                ' The tools panel is shown if either the report button or advanced search is
                ' wanted.
                Me.PnlTools.Visible = .PrintToTelerikReport Or .ShowAdvancedSearch
                If .PrintToTelerikReport Then
                    Me.PnlBtnReportPrint.Visible = True
                    Me.btnPrintReport.ButtonElement.ForeColor = Color.Black
                End If
                Me.chkAdvancesSearch.Visible = .ShowAdvancedSearch
                ' StyleData1 binds the data and applies column settings, so it must run before
                ' best fit and before the stored styles, which both act on the bound columns.
                Me.StyleData1()
                If Me.FrmSettings.BestFitColumn Then
                    Me.Data1.BestFitColumns()
                End If
                Me.Data1.AutoExpandGroups = Me.FrmSettings.ExpandAll

                ' The saved style for this Scode is applied last, on top of the configured
                ' columns. FormClosed saves it again with the same Scode.
                Dim TlStyleManager As New SoftexEngine.SoftexGridStyler(Me.Data1, Me.FrmSettings.Scode)
                TlStyleManager.LoadTelerikStyles()
                TlStyleManager = Nothing
            End With
        End If
        Me.Enabled = True
        Cursor.Current = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Exports the grid as currently shown to an ExcelML file chosen by the user. With no rows it
    ''' only shows the no-data message, and the wait cursor is reset in both cases.
    ''' </summary>
    Protected Overrides Sub SaveData()
        Me.Cursor = Cursors.WaitCursor
        If Me.Data1.Rows.Count > 0 Then
            'Showing save dialog 
            Using SaveDialog As New SaveFileDialog()
                ' The exporter writes ExcelML, which is XML, under the .xls extension.
                SaveDialog.Filter = "Excel Files (*.xls)|*.xls"

                If SaveDialog.ShowDialog() = DialogResult.OK Then
                    Application.DoEvents()
                    'Creating new exporter object 
                    Dim exporter As ExportToExcelML = New ExportToExcelML(Me.Data1)

                    'Applying the default export settings. 
                    exporter.ExportVisualSettings = True

                    ' A new exporter is made for each save, so the handlers added here never pile
                    ' up across saves. Any exception is logged and reported through Connerror
                    ' instead of the success message.
                    Try
                        'Hooking CellFormatting and TableCreated events for applying user formatting. 
                        AddHandler exporter.ExcelCellFormatting, AddressOf exporter_ExcelCellFormatting
                        AddHandler exporter.ExcelTableCreated, AddressOf exporter_ExcelTableCreated

                        'Running the exporter. 
                        exporter.RunExport(SaveDialog.FileName)

                        ' Reached only if RunExport returned without throwing.
                        SoftexLangEngine.GlobalFunctions.ShowTextMsg(re.GetText(CStr(msgs.SavedSuccessfully), SoftexLangEngine.ResourcesEngine.TextType.Planner))
                    Catch ex As Exception
                        Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                        Softex_Library_Variables_and_Routines.Connerror()
                    End Try
                End If
            End Using

        Else
            'Else the exporter won't work 
            SoftexLangEngine.GlobalFunctions.ShowTextMsg(re.GetText(CStr(msgs.NoDataToSave), SoftexLangEngine.ResourcesEngine.TextType.Planner), True)
        End If
        Me.Cursor = Cursors.Arrow
    End Sub
    ''' <summary>
    ''' Only cells with both a grid row index and a column index above -1 are painted white. All
    ''' other cells keep the visual settings exported from the grid.
    ''' </summary>
    Private Sub exporter_ExcelCellFormatting(ByVal sender As Object, ByVal e As ExcelCellFormattingEventArgs)
        If e.GridRowIndex > -1 And e.GridColumnIndex > -1 Then
            'Set cells interior color to white color 
            e.ExcelStyleElement.InteriorStyle.Color = Color.White
        End If
    End Sub
    ''' <summary>
    ''' Runs once per exported sheet, but formats only sheet 0. The row added there is 48 high and
    ''' holds the form's title label text.
    ''' </summary>
    Private Sub exporter_ExcelTableCreated(ByVal sender As Object, ByVal e As ExcelTableCreatedEventArgs)
        'Checking the SheetIndex of the event arguments to ensure that we will apply the following formatting only to the  
        'first exported sheet. 
        If e.SheetIndex = 0 Then
            Dim export As ExportToExcelML = CType(sender, ExportToExcelML)
            'Inserting a custom title row 
            Dim singleStyle As SingleStyleElement = export.AddCustomExcelRow(e.ExcelTableElement, 48, lbltitle.Text)
            singleStyle.AlignmentElement.HorizontalAlignment = HorizontalAlignmentType.Center
            singleStyle.AlignmentElement.VerticalAlignment = VerticalAlignmentType.Center
            singleStyle.InteriorStyle.Pattern = InteriorPatternType.Solid
            singleStyle.InteriorStyle.Color = Color.SteelBlue
            singleStyle.FontStyle.Color = Color.White
            singleStyle.FontStyle.Bold = True
            singleStyle.FontStyle.Size = 12
        End If
    End Sub

    ''' <summary>
    ''' Sends the grid to a Telerik report with the current title, language and grouping. With no
    ''' rows it shows the no-data message, and with no options it does nothing.
    ''' </summary>
    Private Sub btnPrintReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPrintReport.Click
        Me.Cursor = Cursors.WaitCursor
        If Me.Data1.Rows.Count <> 0 Then
            If Not IsNothing(Me.FrmSettings) Then
                'Get grouping list in case of report printing
                Me.ReportGrouping = Nothing
                ' Grouped columns are taken in the order of the Columns collection, not the order
                ' of GroupDescriptors. For example, if the grid is grouped by Region then Year and
                ' the Year column comes first, the list is Year, Region.
                If Me.Data1.GroupDescriptors.Count > 0 Then
                    Me.ReportGrouping = New List(Of ElvaTra.RepColumns)

                    For Each col As Telerik.WinControls.UI.GridViewDataColumn In Me.Data1.Columns
                        If col.IsGrouped Then
                            Me.ReportGrouping.Add(New ElvaTra.RepColumns(col.Name, col.HeaderText, col.Name, col.Width))
                        End If
                    Next
                End If

                'filtered grid
                Dim CurrentGrid As RadGridView = Nothing
                ' With advanced search checked, the report gets a copy holding only the rows the
                ' grid still shows after filtering, and only its visible columns. Otherwise the
                ' live grid is passed as is.
                If Me.chkAdvancesSearch.Checked Then
                    'user request a filtered version so we have to create new grid with the same settings
                    CurrentGrid = Me.GetTelerikGirdCopy(Me.Data1)
                Else
                    CurrentGrid = Me.Data1
                End If
                ' The fill column and font size come from the options, and the fifth argument is
                ' left at its default.
                ElvaTra.GlobalFunctions.ExportToTelerik(CurrentGrid, CType(Softex_Library_Variables_and_Routines.Lang, SoftexEngine.Languages), lbltitle.Text, _
                                                                     Me.FrmSettings.ReportFillColumnName, , Me.ReportGrouping, FrmSettings.ReportFontSize)

            End If
        Else
            SoftexLangEngine.GlobalFunctions.ShowTextMsg(re.GetText(CStr(msgs.NoDataToCreateReport), SoftexLangEngine.ResourcesEngine.TextType.Planner), True)
        End If
        Me.Cursor = Cursors.Arrow
    End Sub

    ''' <summary>
    ''' Builds a separate grid with the same visible columns and a new table filled from the rows
    ''' Data1 currently shows. Data1's DataSource must be a DataTable, which StyleData1 ensures, or
    ''' the cast fails.
    ''' </summary>
    Private Function GetTelerikGirdCopy(ByRef OrgGrid As RadGridView) As RadGridView
        ''any change in columns data types (changing images to text binding) on designer won't affect it as code change is required to accommodate the new change
        Dim NewGrid As New RadGridView
        ' Clone copies the structure only, so DT starts empty but keeps every column, including
        ' those hidden in the grid.
        Dim DT As DataTable = CType(OrgGrid.DataSource, DataTable).Clone
        With NewGrid
            For Each DataColumn As GridViewDataColumn In OrgGrid.Columns
                If DataColumn.IsVisible Then    ' only show/export visible columns
                    .Columns.Add(DataColumn.Name)
                    With .Columns(DataColumn.Name)
                        .HeaderText = DataColumn.HeaderText
                        .FormatString = DataColumn.FormatString    ' for images type (icon logic)
                        .TextAlignment = DataColumn.TextAlignment
                        .Width = DataColumn.Width
                    End With
                End If
            Next
        End With

        ' ChildRows follows the grid's current view, so rows removed by filtering are not copied.
        ' When the grid is grouped, its entries are group rows that AddRows descends into.
        For Each master As GridViewRowInfo In OrgGrid.ChildRows
            If Not IsNothing(master) Then
                Me.AddRows(OrgGrid, DT, master)
            End If
        Next
        ' Marks every copied row as Unchanged before the table is bound.
        DT.AcceptChanges()

        NewGrid.DataSource = DT
        Return NewGrid
    End Function

    ''' <summary>
    ''' Any row with children is treated as a group and descended recursively; a row without
    ''' children is copied into the table through the ItemArray of its bound DataRowView. With two
    ''' grouping levels, for example, the path is group, then subgroup, then data rows. Each leaf's
    ''' DataBoundItem must be a DataRowView whose row matches the cloned columns, or the cast or
    ''' Rows.Add fails.
    ''' </summary>
    Private Sub AddRows(ByRef grid As RadGridView, ByRef GridDataSource As DataTable, ByVal r As GridViewRowInfo)
        If r.ChildRows.Count > 0 Then
            For Each subrow As GridViewRowInfo In r.ChildRows
                Me.AddRows(grid, GridDataSource, subrow)
            Next
        Else
            GridDataSource.Rows.Add(CType(r.DataBoundItem, DataRowView).Row.ItemArray)
        End If

    End Sub

    ''' <summary>
    ''' Binds the data and makes the grid read-only. Headers, widths, formats, order, visibility,
    ''' grouping and the summary row are applied only when a non-empty LstOfDisplayingColumns is
    ''' given; otherwise every column shows with its defaults.
    ''' </summary>
    Private Sub StyleData1()
        With Data1
            .DataSource = Me.SetDataSourceWithSortColumn
            .EnableSorting = Me.FrmSettings.AllowSorting
            .EnableGrouping = Me.FrmSettings.AllowGrouping
            .AllowAddNewRow = False
            .AllowEditRow = False
            .AllowDeleteRow = False
            .AllowColumnResize = True
            .AllowAutoSizeColumns = True

            ''see if user specified specific columns to be displayed
            If Not IsNothing(Me.FrmSettings.LstOfDisplayingColumns) AndAlso Me.FrmSettings.LstOfDisplayingColumns.Count > 0 Then
                ' if so, then hide the rest of columns
                Dim found As Boolean = False
                ' For each data column, the settings list is searched by name. found ends True
                ' only when Exit For leaves on a match, because each non-matching entry resets it
                ' to False. Grid columns are looked up by data column name, so the grid's columns
                ' must carry those names.
                For Each DataColumn As DataColumn In Me.FrmSettings.GridDataSource.Columns
                    For Each ColumnSettings As ColumnsSettings In Me.FrmSettings.LstOfDisplayingColumns
                        found = False   ''initialize for each column
                        If DataColumn.ColumnName = ColumnSettings.ColName_ Then
                            ''set its new name
                            With .Columns(ColumnSettings.ColName_)
                                .HeaderText = ColumnSettings.ColHeader_

                                ''set its new width
                                .Width = ColumnSettings.ColWidth_

                                ''set format string
                                .FormatString = Me.GetFormat(ColumnSettings.ColFormat_, ColumnSettings)
                                ''set direction
                                If ColumnSettings.txtDirection_ > 0 Then
                                    ' A txtDirection_ of 0 or less keeps the grid's default
                                    ' alignment.
                                    .TextAlignment = ColumnSettings.txtDirection_
                                End If

                                ' set Excel export type (only for date)
                                If Me.FrmSettings.ExportToExcelFile Then
                                    ' The custom date export format is set only when Excel export
                                    ' is enabled and the source column holds DateTime values.
                                    Dim TypeName As String = Me.FrmSettings.GridDataSource.Columns(ColumnSettings.ColName_).DataType.ToString
                                    If TypeName = "System.DateTime" OrElse TypeName = "System.Date" Then
                                        .ExcelExportType = Telerik.WinControls.UI.Export.DisplayFormatType.Custom
                                        .ExcelExportFormatString = "d/mm/yyyy"
                                    End If
                                End If
                            End With
                            ''see if user wanted to change its ordinal position
                            If ColumnSettings.NewIndex_ > -1 AndAlso ColumnSettings.NewIndex_ <= Me.FrmSettings.LstOfDisplayingColumns.Count - 1 Then
                                ''options are either reorder the old collection order or specify new one
                                'NOTE: I dont want to sort the previous collection as it specifies index for each column
                                'like old index =1 new=2)
                                'so, i will use specific order approach
                                Data1.Columns.Move(Data1.Columns(ColumnSettings.ColName_).Index, ColumnSettings.NewIndex_)
                            End If
                            found = True
                            Exit For
                        Else
                            found = False
                        End If

                    Next

                    ' hide column if set to
                    With Data1.Columns(DataColumn.ColumnName)
                        ' Columns not named in the list become invisible and are also removed from
                        ' the column chooser, so the user cannot bring them back.
                        .IsVisible = found
                        .VisibleInColumnChooser = found
                    End With
                Next

                ''add group by functionality
                If Me.FrmSettings.AllowGrouping Then
                    ' Grouping and the summary row both read LstOfDisplayingColumns, so they run
                    ' only inside this check.
                    SetGridGrouping()
                End If

                ''add summary row
                If Me.FrmSettings.AllowSummaryRow Then
                    AddSummaryRow()
                End If
            End If
        End With
    End Sub
    ''' <summary>
    ''' Maps the format choice to a .NET composite format string; for example, "{0:N2}" shows 1234.5
    ''' as 1,234.50 under an en-US culture. UserFormat returns the column's own format, else the
    ''' summary's, else an empty string. Any other value also gives an empty string.
    ''' </summary>
    Private Function GetFormat(ByVal ColFormat As enumFormatStrings, Optional ByVal ColSettings As ColumnsSettings = Nothing, Optional ByVal SummarySettings As SummaryRowFormatStrings = Nothing) As String
        Select Case ColFormat
            Case enumFormatStrings.DecimalFormat
                Return "{0:N2}"
            Case enumFormatStrings.DateFormat
                Return "{0:d}"
            Case enumFormatStrings.IntegerFormat
                Return "{0}"
            Case enumFormatStrings.UserFormat
                If Not IsNothing(ColSettings) Then
                    Return ColSettings.ColUserFormat_
                ElseIf Not IsNothing(SummarySettings) Then
                    Return SummarySettings.UserSummaryFormat
                Else
                    Return ""
                End If
            Case Else
                Return ""
        End Select
    End Function
    ''' <summary>
    ''' Sets an ascending sort on SortColumnName on the table's DefaultView and returns the table
    ''' itself, renamed "Source". SortColumnName must not be Nothing because Trim runs first. A
    ''' blank name, or one not found among the columns, skips sorting.
    ''' </summary>
    Private Function SetDataSourceWithSortColumn() As DataTable
        Dim Table As DataTable
        With Me.FrmSettings
            If .SortColumnName.Trim.Length > 0 AndAlso .GridDataSource.Columns.Contains(.SortColumnName) Then
                Dim View As DataView = .GridDataSource.DefaultView
                View.Sort = Me.FrmSettings.SortColumnName & " ASC"
                Table = View.Table
                View = Nothing
            Else
                Table = .GridDataSource
            End If
        End With
        Table.TableName = "Source"
        Return Table
    End Function
    ''' <summary>
    ''' Adds group descriptors in GroupingOrder_ sequence. For example, A at order 1, B at 0 and C
    ''' at 2, all flagged, give a count of 3; pass 0 adds B, pass 1 adds A and pass 2 adds C. Orders
    ''' must run from 0 without gaps: with two flagged columns at orders 0 and 5, only passes 0 and
    ''' 1 run and the second is never grouped. Columns sharing an order are added in list order.
    ''' </summary>
    Private Sub SetGridGrouping()
        With Me.FrmSettings
            '1.first get number of settings of grouping
            Dim FoundGroup As Integer = 0
            Dim GroupList As New Generic.List(Of String)
            Dim CountOfUseInGrouping As Integer = 0
            For Each item As ColumnsSettings In .LstOfDisplayingColumns
                If item.UseInGrouping_ Then
                    CountOfUseInGrouping += 1
                End If
            Next

            '2.now loop to add grouping with the correct order
            'we will start with 0 until number of expected groups
            While FoundGroup <= CountOfUseInGrouping - 1
                For Each ColumnSettings As ColumnsSettings In .LstOfDisplayingColumns
                    If ColumnSettings.UseInGrouping_ And ColumnSettings.GroupingOrder_ = FoundGroup Then
                        Me.Data1.GroupDescriptors.Add(ColumnSettings.ColName_, ComponentModel.ListSortDirection.Ascending)
                    End If
                Next

                FoundGroup += 1
            End While
        End With
    End Sub
    ''' <summary>
    ''' Builds one bottom summary row with an item for each column that has SummaryRowSettings_; if
    ''' no column has them, no row is added. Each item's text is the translated aggregate name, " =
    ''' " and the format; Sum with DecimalFormat in English gives "Sum = {0:N2}". Only "count" and
    ''' "sum" have texts built in TranslateText.
    ''' </summary>
    Private Sub AddSummaryRow()
        Dim grdsummary As GridViewSummaryRowItem = Nothing
        Dim SummaryContent As String = ""
        With Me.FrmSettings
            For Each ColumnSettings As ColumnsSettings In Me.FrmSettings.LstOfDisplayingColumns
                If Not IsNothing(ColumnSettings.SummaryRowSettings_) Then
                    If IsNothing(grdsummary) Then
                        grdsummary = New GridViewSummaryRowItem
                    End If
                    With ColumnSettings.SummaryRowSettings_
                        SummaryContent = Me.re.GetText(.AggregateFunction.ToString.ToLower, SoftexLangEngine.ResourcesEngine.TextType.Planner) + " = " + Me.GetFormat(.FormatString, Nothing, ColumnSettings.SummaryRowSettings_)
                        grdsummary.Add(New GridViewSummaryItem(ColumnSettings.ColName_, SummaryContent, .AggregateFunction))
                    End With
                End If
            Next

        End With
        If Not IsNothing(grdsummary) Then
            Data1.SummaryRowsBottom.Add(grdsummary)
        End If
    End Sub

    Private Sub chkAdvancesSearch_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkAdvancesSearch.CheckedChanged
        ' The print button also reads Checked to decide whether to copy only the filtered rows.
        Data1.EnableFiltering = chkAdvancesSearch.Checked
    End Sub

    ''' <summary>
    ''' When ShowZeros is False, numeric cells whose value equals 0 show blank text. Only the
    ''' displayed text is cleared; the cell value is untouched.
    ''' </summary>
    Private Sub Data1_CellFormatting(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.CellFormattingEventArgs) Handles Data1.CellFormatting
        If e.RowIndex > -1 AndAlso e.ColumnIndex > -1 AndAlso Not IsNothing(Me.FrmSettings) Then
            If Me.FrmSettings.ShowZeros = False Then
                Dim ce As GridCellElement = e.CellElement
                If IsNumeric(ce.Value) AndAlso ce.Value = 0 Then ce.Text = ""
            End If
        End If
    End Sub

    ''' <summary>
    ''' Registers texts for the current language, but only when StartBuild returns True; EndBuild
    ''' then closes that pass. Both language branches register the count and sum labels and the
    ''' three message keys, while only the English one registers captions for the search box and the
    ''' print button. The mirror then applies the stored texts for Me.Name in
    ''' StartupRoutines.DefaultLang to the form and its tooltips.
    ''' </summary>
    Private Sub TranslateText()
        Me.re = New SoftexLangEngine.ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
        If Me.re.StartBuild Then
            Select Case Softex_Library_Variables_and_Routines.Lang
                Case SoftexEngine.Languages.Arabic
                    Me.re.BuildText("count", SoftexLangEngine.ResourcesEngine.TextType.Planner, "العدد")
                    Me.re.BuildText("sum", SoftexLangEngine.ResourcesEngine.TextType.Planner, "المجموع")

                    Me.re.BuildText(CStr(msgs.SavedSuccessfully), SoftexLangEngine.ResourcesEngine.TextType.Planner, "تم الحفظ بنجاح . . .")
                    Me.re.BuildText(CStr(msgs.NoDataToSave), SoftexLangEngine.ResourcesEngine.TextType.Planner, "لا توجد معلومات للحفظ")
                    Me.re.BuildText(CStr(msgs.NoDataToCreateReport), SoftexLangEngine.ResourcesEngine.TextType.Planner, "لا توجد معلومات لفتح التقرير")
                Case SoftexEngine.Languages.English
                    Me.re.BuildText(Me.chkAdvancesSearch.Name, SoftexLangEngine.ResourcesEngine.TextType.Mirror, "Advanced Search")
                    Me.re.BuildText(Me.btnPrintReport.Name, SoftexLangEngine.ResourcesEngine.TextType.Mirror, "Print Report")
                    Me.re.BuildText("count", SoftexLangEngine.ResourcesEngine.TextType.Planner, "Count")
                    Me.re.BuildText("sum", SoftexLangEngine.ResourcesEngine.TextType.Planner, "Sum")

                    Me.re.BuildText(CStr(msgs.NoDataToSave), SoftexLangEngine.ResourcesEngine.TextType.Planner, "There Is No Data To Save")
                    Me.re.BuildText(CStr(msgs.SavedSuccessfully), SoftexLangEngine.ResourcesEngine.TextType.Planner, "Data Exported Successfully . . .")
                    Me.re.BuildText(CStr(msgs.NoDataToCreateReport), SoftexLangEngine.ResourcesEngine.TextType.Planner, "No Data To Open The Report")
            End Select
            Me.re.EndBuild()
        End If
        Using MyMirror As New SoftexLangEngine.Mirror(Me.Name, StartupRoutines.DefaultLang, System.Reflection.Assembly.GetExecutingAssembly().GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
            MyMirror.MirrorText(Me, Me.ToolTip1)
        End Using
    End Sub
    ''' <summary>
    ''' Saves the grid's style under Scode, behind the same check Load uses, so a form set up
    ''' without data never writes styles.
    ''' </summary>
    Private Sub FrmDynamicRadGrid_FormClosed(ByVal sender As System.Object, ByVal e As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        Me.Cursor = Cursors.WaitCursor
        If Not IsNothing(Me.FrmSettings) AndAlso Not IsNothing(Me.FrmSettings.GridDataSource) Then
            Dim TlStyleManager As New SoftexEngine.SoftexGridStyler(Me.Data1, Me.FrmSettings.Scode)
            TlStyleManager.SaveTelerikStyles()
        End If

        Me.Cursor = Cursors.Arrow
    End Sub
End Class
