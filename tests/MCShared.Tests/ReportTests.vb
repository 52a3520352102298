Imports MC_Shared
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports Telerik.Reporting
Imports Xunit

''' <summary>
''' The printed documents of 003, each built as the MC programs build it (its constructor with a
''' document's data) and shown through the engine's ShowTelerikReport: the viewer shows that
''' document's lines and figures. Then the rules they rest on: columns switched by setup keys,
''' the room of blank remarks and the footer, the pictures of genericpics.
''' </summary>
<Collection("Lang")>
Public Class ReportTests
    Implements IDisposable

    ''' <summary>
    ''' The logo is stored under this picture type with the number 4, both in the first report test
    ''' and in the logo test. CYVELIAInvoice reads it from there into its logoimage box.
    ''' </summary>
    Private Const StoreHeader As SystemEnums.EnumGenericPicType = SystemEnums.EnumGenericPicType.StoreDocumentHeader
    ''' <summary>
    ''' Columns are found by their exact printed header text, so these constants must match the
    ''' report's captions character for character.
    ''' </summary>
    Private Const ItemNameHeader As String = "إســـــم الصـــــنف"
    ''' <summary>
    ''' This header is two lines joined by vbCrLf. A header broken any other way would not match,
    ''' and ReportColumnTexts would find no column.
    ''' </summary>
    Private Const PartnoHeader As String = "رقم القطعه" & vbCrLf & "Part no"

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test starts with a fresh report session
    ''' and an empty picture cache. A logo set by one test is therefore never read from the cache by
    ''' the next.
    ''' </summary>
    Public Sub New()
        StartReportSession()
        ClearReportPictureCache()
    End Sub

    ''' <summary>
    ''' Clears the picture cache again after each test, so pictures set here do not reach later
    ''' tests of the Lang collection.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ClearReportPictureCache()
    End Sub

    ''' <summary>A sales invoice of two lines (4 x 25.50 and 10 x 3.00 at 14% tax): items 132, taxes 18.48.</summary>
    Private Function TwoLines() As DataTable
        ' The row fields go in this order: code, part number, name, unit, quantity, price, tax
        ' percent, remarks. Worked: 4 x 25.50 = 102.00, plus 14% = 14.28, gives 116.28. Likewise
        ' 10 x 3.00 = 30.00, plus 4.20, gives 34.20.
        Return ReportLines({101, "P-1", "Bolt", "pc", 4D, 25.5D, 14D, ""}, {102, "P-2", "Nut", "box", 10D, 3D, 14D, ""})
    End Function

    ''' <summary>
    ''' The totals are passed beside the lines (items 132, taxes 18.48, discount 2, additions 5) and
    ''' must agree with TwoLines by hand. Then come remarks, show taxes, a flag fixed at True, show
    ''' footer, token, address and phone.
    ''' </summary>
    Private Function Invoice(ByVal Remarks As String, Optional ByVal ShowSalesTaxes As Boolean = True, Optional ByVal ShowFooter As Boolean = True) As CYVELIAInvoice
        Return New CYVELIAInvoice("فاتورة مبيعات : 7", TwoLines, getdatex(New Date(2024, 3, 5)), "Main store", "Nile Trading",
                                  132D, 18.48D, 2D, 5D, Remarks, ShowSalesTaxes, True, ShowFooter, "Token-7", "5 River St.", "0123 456")
    End Function

#Region "Each report, from a document"
    <Fact>
    Public Sub CYVELIAInvoice_shows_the_invoice_lines_client_totals_and_logo()
        ' Keys go as name/value pairs. Part number and code are switched on; the tax-total-only
        ' and footer-height keys get Nothing.
        SetReportKeys("ShowPartnoInInvoices", "1", "ShowCodeInInvoices", "1", "ShowSalesTaxesTotalOnly", Nothing, "footerheight", Nothing)
        ' The picture here is 300 by 120. Being under the 200-pixel cap, it keeps its height of
        ' 120 in the shown viewer.
        SetReportPicture(StoreHeader, 4, ReportPictureBytes(300, 120))
        ' The viewer stays open after ShownReport, so each test closes it in Finally. A failing
        ' assertion then does not leave a window behind.
        Dim V As FrmTelerikReportViewer = ShownReport(Invoice("Deliver by Sunday"), "Invoice 7")
        Try
            Assert.Equal({"Bolt", "Nut"}, ReportColumnTexts(V, ItemNameHeader))
            Assert.Equal({"101", "102"}, ReportColumnTexts(V, "كود"))
            Assert.Equal({"P-1", "P-2"}, ReportColumnTexts(V, PartnoHeader))
            Assert.Equal({"4.00", "10.00"}, ReportColumnTexts(V, "كميه"))
            ' The line total is quantity times price, before tax: 4 x 25.50 and 10 x 3.00.
            Assert.Equal({"102.00", "30.00"}, ReportColumnTexts(V, "إجمالى"))
            ' This is 14% of each line total: 102 x 0.14 = 14.28 and 30 x 0.14 = 4.20.
            Assert.Equal({"14.28", "4.20"}, ReportColumnTexts(V, "قيمة" & vbCrLf & "ض.م."))
            Assert.Equal({"116.28", "34.20"}, ReportColumnTexts(V, "إجمالى + ض.م."))

            Assert.Equal("فاتورة مبيعات : 7", V.FieldText("txttitle"))
            ' The expected date is built with ToShortDateString, so the test follows the machine's
            ' date format instead of fixing one.
            Assert.Equal(": " & New Date(2024, 3, 5).ToShortDateString, V.FieldText("txtedate"))
            Assert.Equal(": Nile Trading", V.FieldText("txteclientname"))
            Assert.Equal(": 0123 456", V.FieldText("txtephone"))
            Assert.Equal(": 5 River St.", V.FieldText("txteaddress"))
            ' Figures print in the "##,##0.00" pattern, so the expected text is formatted the same
            ' way rather than written out.
            Assert.Equal(Format(132D, "##,##0.00"), V.FieldText("txttotalitems"))
            Assert.Equal(Format(18.48D, "##,##0.00"), V.FieldText("txtsalestaxesamounttotal"))
            ' The items total plus taxes: 132 + 18.48 = 150.48.
            Assert.Equal(Format(150.48D, "##,##0.00"), V.FieldText("txtitemstotalplussalestaxes"))
            ' 132 + 5 + 18.48 - 2
            Assert.Equal(Format(153.48D, "##,##0.00"), V.FieldText("txtnet"))
            Assert.Equal(Format(2D, "##,##0.00"), V.FieldText("txtdiscount"))
            Assert.Equal(Format(5D, "##,##0.00"), V.FieldText("txtadditions"))
            Assert.Equal("Deliver by Sunday", V.FieldText("txtremarks"))
            Assert.Equal("Token-7", V.FieldText("txttoken"))
            Assert.Equal(120, ReportPicture(V, "logoimage").Height)
        Finally
            V.Close()
        End Try
    End Sub

    <Fact>
    Public Sub OperationDocPrintRPT_shows_the_documents_lines_store_side_and_due_date()
        ' The second line has an empty part number and remark. The remarks column still gives one
        ' entry per line, an empty one for the clip.
        Dim Doc As DataTable = ReportLines({7, "A-7", "Cable", "m", 12.5D, 0D, 0D, "cut in two"}, {8, "", "Clip", "pc", 40D, 0D, 0D, ""})
        ' The report takes dates as getdatex integers and prints them back as short dates.
        Dim Move As Integer = getdatex(New Date(2024, 6, 1)), Due As Integer = getdatex(New Date(2024, 6, 15))
        ' The arguments are title, lines, move date, due date, store, side name and remarks.
        Dim V As FrmTelerikReportViewer = ShownReport(New OperationDocPrintRPT("أمر تشغيل 12", Doc, Move, Due, "Workshop", "Delta Works", "Urgent"), "Operation 12")
        Try
            Assert.Equal({"Cable", "Clip"}, ReportColumnTexts(V, ItemNameHeader))
            Assert.Equal({"12.50", "40.00"}, ReportColumnTexts(V, "كميه"))
            Assert.Equal({"cut in two", ""}, ReportColumnTexts(V, "ملاحظات"))
            Assert.Equal("أمر تشغيل 12", V.FieldText("txttitle"))
            Assert.Equal("تاريخ : " & New Date(2024, 6, 1).ToShortDateString, V.FieldText("txtdate"))
            Assert.Equal("تاريخ الاستحقاق/التنفيذ : " & New Date(2024, 6, 15).ToShortDateString, V.FieldText("txtduedate"))
            Assert.Equal("المخزن : Workshop", V.FieldText("txtstorename"))
            Assert.Equal("Delta Works", V.FieldText("txtsidename"))
            Assert.Equal("Urgent", V.FieldText("txtremarks"))
        Finally
            V.Close()
        End Try
    End Sub

    <Fact>
    Public Sub RptTaxesDiscountDocument_prints_the_notice_once_with_the_discount_in_words()
        ' After the date, company and address come the source invoice numbers, the discount
        ' 1234.5, the invoices amount 24690 and the two currency words. Then the client and the
        ' two tax numbers checked below.
        Dim Rep As New RptTaxesDiscountDocument(getdatex(New Date(2024, 2, 1)), "Sample Co.", "10 Sample Road", "15, 16", 1234.5D, 24690D, "جنيه", "قرش",
                                                "Delta Supplies", "3 Port St.", "F-77", "R-88")
        Dim V As FrmTelerikReportViewer = ShownReport(Rep, "Notice")
        Try
            ' The notice is one record. The grid has a single row even though two source invoices
            ' are named.
            Assert.Equal(1, ReportGrid(V).Rows.Count)
            ' This is the discount 1234.5 written in words, using both currency words given to the
            ' constructor.
            Assert.Equal("فقط ألف ومائتان وأربعة وثلاثون جنيه وخمسون قرش لا غير", V.FieldText("txtTafkit"))
            ' This pattern has no zero before the point, unlike the invoice's pattern, so the
            ' expectation uses it as it stands.
            Assert.Equal(Format(1234.5D, "##,##.00") & " جنيه", V.FieldText("txtdiscountamount"))
            Assert.Equal(Format(24690D, "##,##.00") & " جنيه", V.FieldText("txtInvoicesAmount"))
            ' The company name and its address are joined by Environment.NewLine.
            Assert.Equal("تقر Sample Co." & Environment.NewLine & " ومقرها : 10 Sample Road", V.FieldText("txtcompanynameandaddress"))
            ' The date field shows getdate of the stored integer date, so it follows getdate's own
            ' form.
            Assert.Equal(CStr(getdate(getdatex(New Date(2024, 2, 1)))), V.FieldText("txtdate"))
            Assert.Equal("Delta Supplies", V.FieldText("txtclientname"))
            Assert.Equal("15, 16", V.FieldText("txtsourceinvoiceno"))
            Assert.Equal("F-77", V.FieldText("txttaxesfileno"))
            Assert.Equal("R-88", V.FieldText("txttaxesregno"))
        Finally
            V.Close()
        End Try
    End Sub
#End Region

#Region "Rules: columns switched by keys, remarks and footer room, pictures"
    <Fact>
    Public Sub Setup_keys_switch_the_invoice_columns()
        ' Without the part number and code keys those columns are not printed.
        SetReportKeys("ShowPartnoInInvoices", Nothing, "ShowCodeInInvoices", Nothing, "ShowSalesTaxesTotalOnly", Nothing)
        ' Only the remarks are given here. Taxes and footer keep their default of True.
        Dim V As FrmTelerikReportViewer = ShownReport(Invoice(""), "Invoice")
        Try
            Assert.DoesNotContain(PartnoHeader, ReportColumnHeaders(V))
            Assert.DoesNotContain("كود", ReportColumnHeaders(V))
            Assert.Contains("إجمالى + ض.م.", ReportColumnHeaders(V))
        Finally
            V.Close()
        End Try

        ' With the tax-total-only key the tax columns of the lines go, the tax totals stay.
        SetReportKeys("ShowPartnoInInvoices", "1", "ShowSalesTaxesTotalOnly", "1")
        ' The code key was cleared in the first part and is not set again, which is why the code
        ' column is still absent below.
        V = ShownReport(Invoice(""), "Invoice")
        Try
            Assert.Contains(PartnoHeader, ReportColumnHeaders(V))
            Assert.DoesNotContain("كود", ReportColumnHeaders(V))
            Assert.DoesNotContain("إجمالى + ض.م.", ReportColumnHeaders(V))
            ' The tax-percent header also drops out under the tax-total-only key.
            Assert.DoesNotContain("%" & vbCrLf & "ض.م.", ReportColumnHeaders(V))
            Assert.Equal(Format(18.48D, "##,##0.00"), V.FieldText("txtsalestaxesamounttotal"))
        Finally
            V.Close()
        End Try

        ' Taxes not shown: no tax column nor tax total, yet the tax is in the net.
        V = ShownReport(Invoice("", ShowSalesTaxes:=False), "Invoice")
        Try
            ' FieldText gives Nothing for both tax totals here. The part-number and tax-total-only
            ' keys from the previous part are still set for this report.
            Assert.Null(V.FieldText("txtsalestaxesamounttotal"))
            Assert.Null(V.FieldText("txtitemstotalplussalestaxes"))
            Assert.Equal(Format(153.48D, "##,##0.00"), V.FieldText("txtnet"))
        Finally
            V.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Blank_remarks_and_no_footer_take_their_space_away_and_the_footer_height_key_sets_it()
        ' The footer height key is text read as centimetres, as the 3.5 cm page footer below
        ' shows.
        SetReportKeys("footerheight", "3.5")
        Dim WithRemarks As CYVELIAInvoice = Invoice("Remark")
        ' Remarks of only spaces count as blank.
        Dim Blank As CYVELIAInvoice = Invoice("  ")
        ' These reports are inspected as constructed, without being shown, so the sizes and
        ' visibility checked here are settled when the report is built.
        Dim RemarksHeight As Double = ReportItem(Of Panel)(WithRemarks, "PanelRemarks").Height.To(Drawing.UnitType.Cm).Value
        Assert.False(ReportItem(Of Panel)(Blank, "PanelRemarks").Visible)
        ' The footer of the blank-remarks invoice is shorter by exactly the remarks panel's
        ' height, compared in cm to six decimals.
        Assert.Equal(ReportItem(Of ReportFooterSection)(WithRemarks, "ReportFooterSection").Height.To(Drawing.UnitType.Cm).Value - RemarksHeight,
                     ReportItem(Of ReportFooterSection)(Blank, "ReportFooterSection").Height.To(Drawing.UnitType.Cm).Value, 6)
        Assert.Equal(3.5, ReportItem(Of PageFooterSection)(WithRemarks, "PageFooterSection").Height.To(Drawing.UnitType.Cm).Value, 6)
        Assert.False(ReportItem(Of PageFooterSection)(Invoice("", ShowFooter:=False), "PageFooterSection").Visible)
        ' Clears the key again so later tests get the default footer height.
        SetReportKeys("footerheight", Nothing)
    End Sub

    <Fact>
    Public Sub The_logo_comes_from_genericpics_capped_at_200_pixels_and_without_one_the_header_shrinks()
        ' The picture is 200 wide and 500 high. The box is capped at 200 pixels high while the
        ' image itself keeps its 500.
        SetReportPicture(StoreHeader, 4, ReportPictureBytes(200, 500))
        Dim Tall As CYVELIAInvoice = Invoice("")
        Assert.Equal(200.0, ReportItem(Of Telerik.Reporting.PictureBox)(Tall, "logoimage").Height.To(Drawing.UnitType.Pixel).Value, 6)
        Assert.Equal(500, CType(ReportItem(Of Telerik.Reporting.PictureBox)(Tall, "logoimage").Value, Image).Height)

        ' Nothing removes the picture, so the next invoice is built without a logo.
        SetReportPicture(StoreHeader, 4, Nothing)
        Dim None As CYVELIAInvoice = Invoice("")
        Dim Logo As Telerik.Reporting.PictureBox = ReportItem(Of Telerik.Reporting.PictureBox)(None, "logoimage")
        Assert.False(Logo.Visible)
        ' The header lost the logo's designer height; with the tall logo it holds 200 pixels in its place.
        Assert.Equal(ReportItem(Of PageHeaderSection)(Tall, "pageHeader").Height.To(Drawing.UnitType.Pixel).Value - 200.0,
                     ReportItem(Of PageHeaderSection)(None, "pageHeader").Height.To(Drawing.UnitType.Pixel).Value, 3)
        Dim V As FrmTelerikReportViewer = ShownReport(None, "No logo")
        Try
            ' Shown in the viewer as well, the hidden box yields no picture.
            Assert.Null(ReportPicture(V, "logoimage"))
        Finally
            V.Close()
        End Try
    End Sub
#End Region

End Class
