Imports Xunit
Imports ElvaTra
Imports ElvaTra.GlobalFunctions
Imports SoftexEngine
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports Telerik.WinControls.UI

''' <summary>
''' ElvaTra's jobs: a grid (DataGridView, RadGridView) or a view with a column list becomes a
''' report (Report3) that is returned or shown in the engine's viewer, and the paper size is asked
''' when it is not given. Then the rules they rest on: column order, totals, mirroring, paper.
''' </summary>
<Collection("Lang")>
Public Class ReportExportTests

#Region "Helpers"
    ''' <summary>Rows of sales: Item, Qty, Price, Amount, Paid (a check column in the grid).</summary>
    Private Shared Function SalesTable() As DataTable
        Dim T As New DataTable("Sales")
        T.Columns.Add("Item", GetType(String))
        T.Columns.Add("Qty", GetType(Integer))
        T.Columns.Add("Price", GetType(Decimal))
        T.Columns.Add("Amount", GetType(Decimal))
        T.Columns.Add("Paid", GetType(Boolean))
        ' Amount is given as Qty × Price (3 × 2.5 = 7.5, 2 × 60 = 120). Nothing here computes it.
        T.Rows.Add("Pens", 3, 2.5D, 7.5D, True)
        T.Rows.Add("Ink", 2, 60D, 120D, False)
        Return T
    End Function

    ''' <summary>
    ''' A grid over SalesTable: Item left, Qty centred, Amount right and tagged " sum ", Price
    ''' hidden, Paid a check column.
    ''' </summary>
    Private Shared Function SalesGrid() As DataGridView
        ' With AutoGenerateColumns off, only the five columns built here exist, and each binds
        ' through its DataPropertyName.
        Dim G As New DataGridView With {.AutoGenerateColumns = False}
        For Each Name As String In {"Item", "Qty", "Price", "Amount"}
            ' Headers differ from names, so the tests can tell header text in the group header
            ' apart from "=Name" field expressions in the detail.
            G.Columns.Add(New DataGridViewTextBoxColumn With {.Name = Name, .HeaderText = Name & " header", .DataPropertyName = Name})
        Next
        G.Columns.Add(New DataGridViewCheckBoxColumn With {.Name = "Paid", .DataPropertyName = "Paid"})
        G.Columns("Item").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
        G.Columns("Qty").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleCenter
        G.Columns("Amount").DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleRight
        ' The exact Tag " sum ", with its spaces, is what marks a column for a footer total.
        G.Columns("Amount").Tag = " sum "
        ' A hidden column is left out of the report, so Price is absent from the expected detail
        ' cells.
        G.Columns("Price").Visible = False
        G.DataSource = SalesTable()
        Return G
    End Function

    ''' <summary>
    ''' Searches only the report's top-level items by Name. First throws when no section matches,
    ''' which fails the calling test.
    ''' </summary>
    Private Shared Function Section(Of T As SectionBase)(ByVal Rep As Report, ByVal Name As String) As T
        Return Rep.Items.OfType(Of T)().First(Function(s) s.Name = Name)
    End Function

    ''' <summary>The detail cells' values, in the order the report added them.</summary>
    Private Shared Function DetailValues(ByVal Rep As Report) As List(Of String)
        Return Section(Of DetailSection)(Rep, "detail").Items.OfType(Of TextBox)().Select(Function(t) t.Value).ToList
    End Function

    Private Shared Function DetailCell(ByVal Rep As Report, ByVal Value As String) As TextBox
        ' First throws when no detail box has that value, so a missing column fails the test here.
        Return Section(Of DetailSection)(Rep, "detail").Items.OfType(Of TextBox)().First(Function(t) t.Value = Value)
    End Function

    ''' <summary>
    ''' Answers the paper-size dialog once it opens: checks A3 or A4 and saves, or cancels when
    ''' Size is Nothing.
    ''' </summary>
    Private Shared Function AnswerSizeDialog(ByVal Size As String) As Timer
        ' GetTelerikReport shows the size dialog modally and does not return until it closes. This
        ' timer keeps ticking inside the dialog's message loop and answers it from there.
        Dim Tm As New Timer With {.Interval = 100}
        AddHandler Tm.Tick, Sub()
                                Dim F As Form = Application.OpenForms.OfType(Of FrmChooseRepSize)().FirstOrDefault
                                ' Ticks before the dialog opens do nothing.
                                If F Is Nothing Then Exit Sub
                                ' The timer is stopped before clicking, so the dialog is answered
                                ' only once. The caller's Using disposes the returned timer.
                                Tm.Stop()
                                If Size Is Nothing Then
                                    CType(F.Controls.Find("btnexit", True)(0), Button).PerformClick()
                                Else
                                    ' The radio button's name is "chk" followed by the size, e.g.
                                    ' "chkA3".
                                    CType(F.Controls.Find("chk" & Size, True)(0), RadioButton).Checked = True
                                    CType(F.Controls.Find("btnsave", True)(0), Button).PerformClick()
                                End If
                            End Sub
        Tm.Start()
        Return Tm
    End Function
#End Region

#Region "Jobs"
    <Fact>
    Public Sub DataGridViewBecomesAReport()
        Lang = Languages.English
        ' Passing a report size means the paper dialog is never opened.
        Dim Rep As Report = GetTelerikReport(SalesGrid(), Languages.English, "Sales", "", EnumReportSize.A4)
        Assert.Equal("Sales", Rep.Items.OfType(Of ReportHeaderSection)().Single.Items.OfType(Of TextBox)().Single.Value)
        ' The detail holds "=Name" expressions only for visible text columns: hidden Price and the
        ' check column Paid are dropped.
        Assert.Equal({"=Item", "=Qty", "=Amount"}, DetailValues(Rep))
        Assert.Equal({"Item header", "Qty header", "Amount header"}, Section(Of GroupHeaderSection)(Rep, "GroupHeaderSection1").Items.OfType(Of TextBox)().Select(Function(t) t.Value))
        ' The report is bound to a DataView over the grid's two rows.
        Assert.Equal(2, CType(Rep.DataSource, DataView).Count)
    End Sub

    <Fact>
    Public Sub RadGridViewBecomesAReport()
        Lang = Languages.English
        Dim G As New RadGridView With {.AutoGenerateColumns = False}
        ' On a RadGridView, visibility comes from IsVisible and the sum tag is set through
        ' TagProperty, yet the same rules apply.
        G.Columns.Add(New GridViewTextBoxColumn("Item", "Item") With {.HeaderText = "Item header", .TextAlignment = ContentAlignment.MiddleLeft})
        G.Columns.Add(New GridViewTextBoxColumn("Amount", "Amount") With {.TextAlignment = ContentAlignment.MiddleRight})
        G.Columns.Add(New GridViewTextBoxColumn("Qty", "Qty") With {.IsVisible = False})
        G.Columns("Amount").SetValue(ColumnProperties.TagProperty, " sum ")
        G.DataSource = SalesTable()

        Dim Rep As Report = GetTelerikReport(G, Languages.English, "Sales", "", EnumReportSize.A4)
        Assert.Equal({"=Item", "=Amount"}, DetailValues(Rep))
        ' The " sum " tag on Amount produces a "=sum(Amount)" footer box.
        Assert.Contains("=sum(Amount)", Section(Of GroupFooterSection)(Rep, "GroupFooterSection1").Items.OfType(Of TextBox)().Select(Function(t) t.Value))
    End Sub

    <Fact>
    Public Sub ViewAndColumnListBecomeAReport()
        Lang = Languages.English
        Dim Cols As New List(Of RepColumns) From {
            New RepColumns("Item", "Item", "Item", 200),
            New RepColumns("Amount", "Amount", "Amount", 100, Color.Black, Color.White, HorizontalAlign.Right, "N2", True, True, 1, RepColumns.EnumDatatype.Decimal_)}
        ' With a column list, the data comes as a DataView. The Decimal Amount column is wrapped
        ' in Report3.GetAmount instead of being bound directly.
        Dim Rep As Report = GetTelerikReport(Cols, Languages.English, "Sales", SalesTable().DefaultView, "", EnumReportSize.A4, Nothing, 0, True, "-")
        Assert.Equal({"=Item", "=ElvaTra.Report3.GetAmount(Amount)"}, DetailValues(Rep))
        ' The column's "N2" format becomes the box format "{0:N2}".
        Assert.Equal("{0:N2}", DetailCell(Rep, "=ElvaTra.Report3.GetAmount(Amount)").Format)
        ' A sub-report has no report footer ("End of report").
        Assert.False(Section(Of ReportFooterSection)(Rep, "ReportFooterSection1").Visible)
    End Sub

    <Fact>
    Public Sub ExportShowsTheReportInTheViewer()
        Lang = Languages.English
        ' ExportToTelerik shows the viewer instead of returning a report. The viewer is found
        ' among the open forms and then closed and disposed, so later Single() lookups see only
        ' their own viewer.
        ExportToTelerik(SalesGrid(), Languages.English, "Shown sales", "", EnumReportSize.A3)
        Dim Viewer As FrmTelerikReportViewer = Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Single
        Try
            Assert.Equal("Shown sales", Viewer.Text)
            Assert.Equal(System.Drawing.Printing.PaperKind.A3, Viewer.Report.PageSettings.PaperKind)
        Finally
            Viewer.Close()
            Viewer.Dispose()
        End Try
    End Sub

    <Fact>
    Public Sub SizeIsAskedWhenNotGiven()
        Lang = Languages.English
        ' With no size argument, GetTelerikReport opens FrmChooseRepSize, and the timer picks A3
        ' in it.
        Using AnswerSizeDialog("A3")
            Dim Rep As Report = GetTelerikReport(SalesGrid(), Languages.English, "Sales")
            Assert.Equal(System.Drawing.Printing.PaperKind.A3, Rep.PageSettings.PaperKind)
        End Using
        Using AnswerSizeDialog("A4")
            Dim Rep As Report = GetTelerikReport(SalesGrid(), Languages.English, "Sales")
            Assert.Equal(System.Drawing.Printing.PaperKind.A4, Rep.PageSettings.PaperKind)
        End Using
        ' Cancelling the dialog gives no report.
        Using AnswerSizeDialog(Nothing)
            Assert.Null(GetTelerikReport(SalesGrid(), Languages.English, "Sales"))
            ' Besides the Nothing result, the IfCancel flag reads True after a cancelled dialog.
            Assert.True(IfCancel)
        End Using
    End Sub
#End Region

#Region "Rules"
    <Fact>
    Public Sub OnlyVisibleTextColumnsInDisplayOrder()
        Dim G As DataGridView = SalesGrid()
        G.Columns("Price").Visible = True
        ' Showing Price and moving Amount to display index 0 makes display order differ from
        ' collection order.
        G.Columns("Amount").DisplayIndex = 0
        ' (Mono renumbers the other columns its own way, so the order expected is read back.)
        Dim TextCols = G.Columns.Cast(Of DataGridViewColumn).Where(Function(c) TypeOf c Is DataGridViewTextBoxColumn).ToList
        Dim Expected As List(Of String) = TextCols.OrderBy(Function(c) c.DisplayIndex).Select(Function(c) "=" & c.Name).ToList
        ' This ensures the later equality could not pass by just following collection order.
        Assert.NotEqual(TextCols.Select(Function(c) "=" & c.Name), Expected)
        Dim Rep As Report = GetTelerikReport(G, Languages.English, "Sales", "", EnumReportSize.A4)
        ' The check column (Paid) is never exported; the order follows DisplayIndex.
        Assert.Equal(Expected, DetailValues(Rep))
    End Sub

    <Fact>
    Public Sub ColumnsTaggedSumAreTotalled()
        Dim G As DataGridView = SalesGrid()
        G.Columns("Qty").Tag = "Sum"          ' no " sum " with spaces: not totalled
        Dim Rep As Report = GetTelerikReport(G, Languages.English, "Sales", "", EnumReportSize.A4)
        Dim Footer As GroupFooterSection = Section(Of GroupFooterSection)(Rep, "GroupFooterSection1")
        Assert.True(Footer.Visible)
        ' Boxes with empty values are filtered out, so only the total for Amount is compared.
        Assert.Equal({"=sum(Amount)"}, Footer.Items.OfType(Of TextBox)().Where(Function(t) t.Value <> "").Select(Function(t) t.Value))

        G.Columns("Amount").Tag = Nothing
        Rep = GetTelerikReport(G, Languages.English, "Sales", "", EnumReportSize.A4)
        ' Once no column is tagged, the group footer is hidden.
        Assert.False(Section(Of GroupFooterSection)(Rep, "GroupFooterSection1").Visible)
    End Sub

    <Fact>
    Public Sub ArabicMirrorsAlignmentAndLayout()
        ' Arabic swaps Left and Right alignments and leaves Center as it is.
        Dim Ar As Report = GetTelerikReport(SalesGrid(), Languages.Arabic, "Sales", "", EnumReportSize.A4)
        Assert.Equal(HorizontalAlign.Right, DetailCell(Ar, "=Item").Style.TextAlign)
        Assert.Equal(HorizontalAlign.Left, DetailCell(Ar, "=Amount").Style.TextAlign)
        Assert.Equal(HorizontalAlign.Center, DetailCell(Ar, "=Qty").Style.TextAlign)
        ' Right to left: the first column docks right; the culture is Arabic.
        Assert.Equal(DockStyle.Right, DetailCell(Ar, "=Item").Dock)
        ' Arabic reports take the ar-EG culture.
        Assert.Equal("ar-EG", Ar.Culture.Name)

        Dim En As Report = GetTelerikReport(SalesGrid(), Languages.English, "Sales", "", EnumReportSize.A4)
        Assert.Equal(HorizontalAlign.Left, DetailCell(En, "=Item").Style.TextAlign)
        Assert.Equal(HorizontalAlign.Right, DetailCell(En, "=Amount").Style.TextAlign)
        Assert.Equal(DockStyle.Left, DetailCell(En, "=Item").Dock)
    End Sub

    <Fact>
    Public Sub GroupColumnLeavesTheDetailAndHeadsTheGroups()
        Dim G As New RadGridView With {.AutoGenerateColumns = False}
        G.Columns.Add(New GridViewTextBoxColumn("Item", "Item"))
        G.Columns.Add(New GridViewTextBoxColumn("Amount", "Amount"))
        G.DataSource = SalesTable()
        Dim GroupBy As New List(Of RepColumns) From {New RepColumns("Item", "Item", "Item", 100)}

        ' The group column Item leaves the detail and becomes both the Grouping and the header
        ' expression of the group named CustomGroup.
        ExportToTelerik(G, Languages.English, "Grouped", "", EnumReportSize.A4, GroupBy)
        Dim Viewer As FrmTelerikReportViewer = Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Single
        Try
            Dim Rep As Report = Viewer.Report
            Assert.Equal({"=Amount"}, DetailValues(Rep))
            Dim Custom As Group = Rep.Groups.First(Function(x) x.Name = "CustomGroup")
            Assert.Equal({"Item"}, Custom.Grouping)
            Assert.True(Custom.GroupHeader.Visible)
            ' The leading "=" is trimmed so that only the expression body is compared.
            Assert.Equal("Item", Custom.GroupHeader.Items.OfType(Of TextBox)().Single.Value.TrimStart("="c))
        Finally
            Viewer.Close()
            Viewer.Dispose()
        End Try

        ' Two group columns named apart from their fields: both group and head by the fields.
        GroupBy = New List(Of RepColumns) From {New RepColumns("colItem", "Item", "Item", 100), New RepColumns("colQty", "Qty", "Qty", 100)}
        ' Grouping uses each RepColumns field ("Item", "Qty"), not its name ("colItem"), and the
        ' header joins the fields with ' - '.
        Dim Grouped As Report = GetTelerikReport(New List(Of RepColumns) From {New RepColumns("Amount", "Amount", "Amount", 100)}, Languages.English, "Grouped", SalesTable().DefaultView, "", EnumReportSize.A4, GroupBy)
        Dim Groups As Group = Grouped.Groups.First(Function(x) x.Name = "CustomGroup")
        Assert.Equal({"Item", "Qty"}, Groups.Grouping)
        Assert.Equal("Item + ' - ' + Qty", Groups.GroupHeader.Items.OfType(Of TextBox)().Single.Value.TrimStart("="c))
    End Sub

    <Fact>
    Public Sub PaperSizeSetsPaperAndWidth()
        Dim A3 As Report = GetTelerikReport(SalesGrid(), Languages.English, "Sales", "", EnumReportSize.A3)
        Assert.Equal(System.Drawing.Printing.PaperKind.A3, A3.PageSettings.PaperKind)
        ' A3 gives the report a width of 1530.
        Assert.Equal(1530, A3.Width.Value)

        ' Three 400-wide columns cross the 1066 of A4 at the third: a 266 spacer moves it on,
        ' and the report widens to 1200 + 266.
        Dim Cols As New List(Of RepColumns)
        For Each Name As String In {"Item", "Qty", "Amount"}
            Cols.Add(New RepColumns(Name, Name, Name, 400))
        Next
        Dim A4 As Report = GetTelerikReport(Cols, Languages.English, "Sales", SalesTable().DefaultView, "", EnumReportSize.A4)
        Assert.Equal(System.Drawing.Printing.PaperKind.A4, A4.PageSettings.PaperKind)
        ' Item spans 0–400 and Qty spans 400–800. Amount would end at 1200, past the A4 edge of
        ' 1066, so an empty box of 1066 − 800 = 266 pushes Amount to start at 1066.
        Assert.Equal({"=Item", "=Qty", "", "=Amount"}, DetailValues(A4))
        Assert.Equal(266.0, Section(Of DetailSection)(A4, "detail").Items.OfType(Of TextBox)()(2).Width.Value)
        Assert.Equal(1466.0, A4.Width.Value)
    End Sub

    <Fact>
    Public Sub FillColumnIsPlacedLast()
        Dim Cols As New List(Of RepColumns)
        For Each Name As String In {"Item", "Qty", "Price", "Amount"}
            Cols.Add(New RepColumns(Name, Name, Name, 100))
        Next
        ' "Qty" in the fill-column position names the column that fills the leftover width.
        Dim Rep As Report = GetTelerikReport(Cols, Languages.English, "Sales", SalesTable().DefaultView, "Qty", EnumReportSize.A4)
        ' Before the fill column, left to right; then from the last column back to it, docked right.
        Assert.Equal({"=Item", "=Amount", "=Price", "=Qty"}, DetailValues(Rep))
        ' Columns after the fill column are docked right, taken from the last one backwards, and
        ' the fill column is added last.
        Assert.Equal(DockStyle.Right, DetailCell(Rep, "=Amount").Dock)
        Assert.Equal(DockStyle.Fill, DetailCell(Rep, "=Qty").Dock)

        ' A totalled fill column that crosses the page edge: the totals keep to the detail's cells.
        Cols = {"Item", "Qty", "Amount"}.Select(Function(n) New RepColumns(n, n, n, 400, Color.Black, Color.White, HorizontalAlign.Left, "", n = "Amount", False, 0, RepColumns.EnumDatatype.String_)).ToList
        Rep = GetTelerikReport(Cols, Languages.English, "Sales", SalesTable().DefaultView, "Amount", EnumReportSize.A4)
        Dim Widths = Function(s As SectionBase) s.Items.OfType(Of TextBox)().Select(Function(t) t.Width.Value).ToList
        ' Item 400, Qty 400 (ending at 800), the 266 spacer to the A4 edge, then Amount 400. The
        ' footer must repeat these widths so the totals stay under their cells.
        Assert.Equal({400.0, 400.0, 266.0, 400.0}, Widths(Section(Of DetailSection)(Rep, "detail")))
        Assert.Equal(Widths(Section(Of DetailSection)(Rep, "detail")), Widths(Section(Of GroupFooterSection)(Rep, "GroupFooterSection1")))
    End Sub

    <Fact>
    Public Sub ZeroAmountsPrintTheDefaultString()
        Dim Cols As New List(Of RepColumns) From {New RepColumns("Amount", "Amount", "Amount", 100)}
        ' The report is built only for its effect: GetAmount is then expected to return the "-"
        ' passed here for zero.
        GetTelerikReport(Cols, Languages.English, "Sales", SalesTable().DefaultView, "", EnumReportSize.A4, Nothing, 0, False, "-")
        ' Report3.GetAmount is found by reflection, with the Decimal overload chosen by its
        ' parameter types, and invoked with Nothing as target, as a shared method.
        Dim GetAmount = Function(v As Decimal) CStr(GetType(RepColumns).Assembly.GetType("ElvaTra.Report3").GetMethod("GetAmount", {GetType(Decimal)}).Invoke(Nothing, {v}))
        Assert.Equal("-", GetAmount(0D))
        ' Non-zero amounts are formatted with n2 in the current culture.
        Assert.Equal(Format(1234.5D, "n2"), GetAmount(1234.5D))
    End Sub
#End Region

End Class
