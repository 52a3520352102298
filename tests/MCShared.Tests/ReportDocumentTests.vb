Imports MC_Shared
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports Telerik.Reporting
Imports Xunit

''' <summary>
''' The printed documents of 003 that read the database beside the data they are given (the
''' client, the document's figures, the items' weights, the pictures of genericpics), each built
''' from a document made in the MC database as the MC programs build it, and shown through the
''' engine's ShowTelerikReport. Then the keys and rules they rest on.
''' </summary>
<Collection("Lang")>
Public Class ReportDocumentTests
    Implements IDisposable

    Private Const ItemsDay As Integer = 45000

    ''' <summary>
    ''' Each test reloads the setup keys from the server and empties the picture cache, so no key or
    ''' picture from an earlier test leaks in. The local coin name is set because the amounts in
    ''' words expected below end in it.
    ''' </summary>
    Public Sub New()
        StartReportSession()
        ClearReportPictureCache()
        SetReportKeys("localcoinname", "جنيه")
    End Sub

    ''' <summary>
    ''' The coin name key and the cached pictures are removed again, so later tests in the same
    ''' collection find neither.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        SetReportKeys("localcoinname", Nothing)
        ClearReportPictureCache()
    End Sub

    ''' <summary>
    ''' Gives back the new client's serial. The reports print this serial as the client code, and
    ''' the address, phone and person given here are compared word for word below.
    ''' </summary>
    Private Function NewClient(ByVal Name As String) As Integer
        Return ReportRow("clients", "name", Name, "address", "5 River St.", "phone", "0123 456", "person", "Mr. Adel", "status", 1)
    End Function

    ''' <summary>
    ''' Gives the stored name of the weight key, so SetReportKeys can set or delete it by name like
    ''' the plain keys.
    ''' </summary>
    Private Shared Function WeightKey(ByVal Key As SoftexSetupKeys.EnumSoftexKeyValue) As String
        Return SoftexSetupKeys.GetKeyName(Key)
    End Function

#Region "JalvoTorRPT"
    <Fact>
    Public Sub JalvoTorRPT_shows_the_invoice_client_lines_totals_and_words()
        Dim Client As Integer = NewClient("Nile Trading")
        ' Fields are code, partno, name, unit, qty, price, tax %, remarks. The amounts are 4 ×
        ' 25.5 = 102 and 10 × 3 = 30, and the tax-inclusive unit prices are 25.5 × 1.14 = 29.07
        ' and 3 × 1.14 = 3.42.
        Dim Doc As DataTable = ReportLines({101, "P-1", "Bolt", "pc", 4D, 25.5D, 14D, ""}, {102, "P-2", "Nut", "box", 10D, 3D, 14D, ""})
        ' The invoice number 7 comes back as txtinvoiceno. 132 is 102 + 30, and 18.48 is 14% of
        ' 132. By the net asserted below, the 5 is added and the 2 is taken off.
        Dim V As FrmTelerikReportViewer = ShownReport(New JalvoTorRPT(Doc, 7, Client, getdatex(New Date(2024, 3, 5)), 132D, 18.48D, 2D, 5D), "Invoice 7")
        Try
            ' ReportColumnTexts matches a header exactly, so the Arabic and English halves must be
            ' joined by vbCrLf as the report writes them.
            Assert.Equal({"1", "2"}, ReportColumnTexts(V, "مسلسل" & vbCrLf & "No"))
            Assert.Equal({"Bolt", "Nut"}, ReportColumnTexts(V, "التفاصيل" & vbCrLf & "DESCRIPTION"))
            Assert.Equal({"pc", "box"}, ReportColumnTexts(V, "الوحده" & vbCrLf & "UNIT"))
            Assert.Equal({"102.00", "30.00"}, ReportColumnTexts(V, "المبلغ" & vbCrLf & "AMOUNT L.E"))
            Assert.Equal({"29.07", "3.42"}, ReportColumnTexts(V, "سعر الوحدة شامل ض.م"))

            Assert.Equal("7", V.FieldText("txtinvoiceno"))
            Assert.Equal(New Date(2024, 3, 5).ToShortDateString, V.FieldText("txtdate"))
            ' Name and address are joined by Environment.NewLine here, not vbCrLf as in the column
            ' headers.
            Assert.Equal("Nile Trading" & Environment.NewLine & "5 River St.", V.FieldText("txtclientdata"))
            Assert.Equal(CStr(Client), V.FieldText("txtclientcode"))
            ' 132 + 5 - 2 + 18.48
            Assert.Equal(Format(153.48D, "#,0.00"), V.FieldText("txtnet"))
            Assert.Equal(Format(132D, "#,0.00"), V.FieldText("txttotal"))
            ' The words spell the net 153.48 as 153 of the coin set in the constructor and 48 of
            ' its fraction.
            Assert.Equal("المبلغ : فقط مائة وثلاثة وخمسون جنيه وثمانية وأربعون قرش لا غير", V.FieldText("txtcaltaf"))
        Finally
            ' Closing in Finally keeps a failed assert from leaving a viewer open. An open viewer
            ' would break the next test's lookup of the single open viewer.
            V.Close()
        End Try
    End Sub
#End Region

#Region "StoreTransDocReport"
    ''' <summary>An out voucher of two items of the test's own (weights 2.5 and 0.2), the second with a remark.</summary>
    Private Function OutVoucher(ByRef Items() As Integer) As DataTable
        ' ByRef hands back the serials of the two new items, whose weights the report reads from
        ' the items table.
        Items = {ReportRow("items", "name", "Bolt", "weight", 2.5D), ReportRow("items", "name", "Nut", "weight", 0.2D)}
        Dim T As DataTable = ReportLines({101, "P-1", "Bolt", "pc", 4D, 0D, 0D, ""}, {102, "P-2", "Nut", "box", 10D, 0D, 0D, "Nut, galvanised"})
        ' The item column is added after ReportLines because the lines helper has none.
        ' StoreDocument passes its name "item" to the report.
        T.Columns.Add("item", GetType(Integer))
        T.Rows(0)("item") = Items(0)
        T.Rows(1)("item") = Items(1)
        Return T
    End Function

    ''' <summary>
    ''' Everything but the direction, the part number choice and the client is fixed, so the two
    ''' voucher tests differ only in these.
    ''' </summary>
    Private Function StoreDocument(ByVal Direction As SystemEnums.EnumDirection, ByVal ShowPartno As Boolean, Optional ByVal Client As Integer = 0) As StoreTransDocReport
        Dim Items() As Integer = Nothing
        Return New StoreTransDocReport("EXAMPLE TRADING", OutVoucher(Items), getdatex(New Date(2024, 4, 9)), "Nile Trading", "إذن صرف", "Delivery note",
                                       ShowPartno, Direction, "item", Client, True)
    End Function

    <Fact>
    Public Sub StoreTransDocReport_shows_the_vouchers_lines_weights_client_and_pictures()
        ' The unit key and the out-voucher weight key are both on for this test.
        SetReportKeys("showunitondocument", "1", WeightKey(SoftexSetupKeys.EnumSoftexKeyValue.ShowWeightOnStoresTransOutDoc), "1")
        ' Each picture is a blank PNG of its own height (90, 60, 30), so each picture box below
        ' can be told apart by the height of what it shows.
        SetReportPicture(SystemEnums.EnumGenericPicType.ManualStoresOutRecieptHeader, 0, ReportPictureBytes(300, 90))
        SetReportPicture(SystemEnums.EnumGenericPicType.ManualStoresOutRecieptFooter, 0, ReportPictureBytes(300, 60))
        SetReportPicture(SystemEnums.EnumGenericPicType.ManualStoresOutRecieptPageFooter, 0, ReportPictureBytes(300, 30))
        Dim Client As Integer = NewClient("Nile Trading")
        Dim Rep As StoreTransDocReport = StoreDocument(SystemEnums.EnumDirection.Out_Transaction, True, Client)
        ' Shown with the out voucher's sort list, so the viewer is found directly instead of
        ' through ShownReport.
        ShowTelerikReport(Rep, "Out voucher", SortList:=Rep.GetSortCriteriaList(True))
        Dim V As FrmTelerikReportViewer = Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Single
        Try
            ' The remark stands for the item's name where there is one; the weight is the item's times the qty.
            Assert.Equal({"Bolt", "Nut, galvanised", ""}, ReportColumnTexts(V, "Desciption                                                                                         البيــــــــــــــان"))
            Assert.Equal({"10.000", "2.000", "12.000"}, ReportColumnTexts(V, "الوزن / كجم" & vbCrLf & "weight/ Kg."))
            Assert.Equal({"pc", "box", ""}, ReportColumnTexts(V, "الوحدة" & vbCrLf & "Unit"))
            Assert.Equal({"P-1", "P-2", ""}, ReportColumnTexts(V, "Part no.    رقم القطعه"))

            Assert.Equal("EXAMPLE TRADING", V.FieldText("txtheadername"))
            Assert.Equal(New Date(2024, 4, 9).ToShortDateString, V.FieldText("txtdate"))
            Assert.Equal("Nile Trading", V.FieldText("txtsidename"))
            Assert.Equal("إذن صرف", V.FieldText("txtdocnamearabic"))
            Assert.Equal("Delivery note", V.FieldText("txtdocnameenglish"))
            Assert.Equal("5 River St.", V.FieldText("txtaddress"))
            Assert.Equal("0123 456", V.FieldText("txtphone"))
            ' Heights are compared rather than bytes, since the pictures differ only in size.
            Assert.Equal(90, ReportPicture(V, "piclogo").Height)
            Assert.Equal(60, ReportPicture(V, "ReportFooterImg").Height)
            Assert.Equal(30, ReportPicture(V, "PageFooterImage").Height)
        Finally
            V.Close()
        End Try
    End Sub

    <Fact>
    Public Sub Store_voucher_columns_follow_the_keys_the_direction_and_the_part_number_choice()
        ' The unit key and the in-voucher weight key are deleted, while the out-voucher weight key
        ' stays on.
        SetReportKeys("showunitondocument", Nothing, WeightKey(SoftexSetupKeys.EnumSoftexKeyValue.ShowWeightOnStoresTransOutDoc), "1",
                      WeightKey(SoftexSetupKeys.EnumSoftexKeyValue.ShowWeightOnStoresTransInDoc), Nothing)
        ' An in voucher: its own weight key is not set, so no weights; no unit without its key; no part numbers when not asked.
        Dim InDoc As StoreTransDocReport = StoreDocument(SystemEnums.EnumDirection.In_Transaction, False)
        Dim V As FrmTelerikReportViewer = ShownReport(InDoc, "In voucher")
        Try
            Assert.DoesNotContain("الوزن / كجم" & vbCrLf & "weight/ Kg.", ReportColumnHeaders(V))
            Assert.DoesNotContain("الوحدة" & vbCrLf & "Unit", ReportColumnHeaders(V))
            Assert.DoesNotContain("Part no.    رقم القطعه", ReportColumnHeaders(V))
            ' Only the two lines show here. The out voucher above, with weights shown, had a third
            ' row for their sum.
            Assert.Equal(2, ReportGrid(V).Rows.Count)
        Finally
            V.Close()
        End Try
        ' Without part numbers the list starts with serial, and with no weights shown it has no w.
        Assert.Equal({"serial", "code", "itemname", "qty"}, InDoc.GetSortCriteriaList(True).Select(Function(x) CStr(x.MyValue)).ToArray)

        ' The out voucher's weight key shows the weights, sorted by with the others.
        Dim OutDoc As StoreTransDocReport = StoreDocument(SystemEnums.EnumDirection.Out_Transaction, True)
        ' Asking for part numbers puts partno where serial was. The out weight key adds w before
        ' qty.
        Assert.Equal({"partno", "code", "itemname", "w", "qty"}, OutDoc.GetSortCriteriaList.Select(Function(x) CStr(x.MyValue)).ToArray)
    End Sub
#End Region

#Region "GalvazoInvoice"
    <Fact>
    Public Sub GalvazoInvoice_shows_the_sales_invoice_from_its_document()
        ' A number from the clock keeps the names different on each run, since the rows inserted
        ' here stay in the database and the names are compared below.
        Dim K As Integer = CInt(Now.Ticks Mod 1000000)
        Dim Client As Integer = NewClient("Delta Foods " & K)
        Dim Salesman As Integer = ReportRow("salesmen", "name", "Samir " & K, "status", 1, "branch", -1)
        Dim CostCentre As Integer = ReportRow("entities", "name", "Exports " & K, "type", CInt(SystemEnums.EnumEntityType.CostCenter), "branch", -1)
        ' As on a machine that has not cached the salesmen and the entities yet.
        Call New SoftexSyncClass("salesmen", "", "", "").ClearCacheonDisk()
        Call New SoftexSyncClass("entities", "", "", "").ClearCacheonDisk()
        ' The day number from getdatex serves as both the move date and the due date.
        Dim Day As Integer = getdatex(New Date(2024, 5, 20))
        ' Amount 900 after 100 of discount on the lines, 14% tax 126, discount 50, additions 20.
        Dim Doc As Integer = ReportRow("documents", "movedate", Day, "code", 31, "doctype", 1, "store", 1, "sidecode", Client, "amount", 900D, "salestaxes", 126D,
                                       "discount", 50D, "additions", 20D, "remarks", "Paid on delivery", "scode", 1, "movetext", "", "basedocument", 0,
                                       "salesman", Salesman, "hasmovement", 1, "pos", 0, "posunpaid", 0D, "safemove", 0, "discount1", 0D, "discount2", 0D,
                                       "duedate", Day, "docclass", 0, "discount3", 0D, "shift", 0, "cc", CostCentre, "coin", 0, "coinrate", 1D, "activity", 0,
                                       "inventorysidecode", 0)
        ' The one item move, 10 out at 100, gives the 1,000 the invoice shows before the lines'
        ' discount.
        ReportRow("itemmoves", "document", Doc, "movedate", Day, "qtyin", 0D, "qtyout", 10D, "price", 100D, "discount", 10D)
        ' A tax discount of 10 on the invoice (a client move of code 8 naming it).
        ReportRow("cmoves", "document", Doc, "client", Client, "movedate", Day, "discount", 10D, "movecode", 8)
        ' 10 × 100 gives the value 1,000, and 1,000 with 14% tax gives 1,140.
        Dim Lines As DataTable = ReportLines({5, "", "Rice 5kg", "bag", 10D, 100D, 14D, ""})

        ' The constructor takes the document's serial, so the header figures are read from the
        ' documents row, not from the lines.
        Dim V As FrmTelerikReportViewer = ShownReport(New GalvazoInvoice(Doc, Lines, 31, Client, Day, "Main store"), "Invoice 31")
        Try
            Assert.Equal({"Rice 5kg"}, ReportColumnTexts(V, "الصنف"))
            Assert.Equal({"1,000.00"}, ReportColumnTexts(V, "القيمة"))
            Assert.Equal({"1,140.00"}, ReportColumnTexts(V, "الإجمالى"))

            Assert.Equal("31", V.FieldText("txtinvoiceno"))
            Assert.Equal(New Date(2024, 5, 20).ToShortDateString, V.FieldText("txtdate"))
            Assert.Equal("الإسم: Delta Foods " & K, V.FieldText("txtclientname"))
            Assert.Equal("الشخص المسئول: Mr. Adel", V.FieldText("txtperson"))
            Assert.Equal("العنوان: 5 River St.", V.FieldText("txtaddress"))
            Assert.Equal(CStr(Client), V.FieldText("txtclientserial"))
            Assert.Equal("Main store", V.FieldText("txtstorename"))
            Assert.Equal("Samir " & K, V.FieldText("txtsalesman"))
            Assert.Equal("Exports " & K, V.FieldText("txtcostcenter"))
            Assert.Equal("Paid on delivery", V.FieldText("txtremarks"))
            ' The amount before the lines' discount; both discounts together; the tax discount.
            Assert.Equal(Format(1000D, "0,0.00"), V.FieldText("txtamount"))
            Assert.Equal(Format(150D, "0,0.00"), V.FieldText("txtitemdiscount"))
            Assert.Equal(Format(126D, "0,0.00"), V.FieldText("txtsalestaxes"))
            Assert.Equal(Format(10D, "0,0.00"), V.FieldText("txttaxesdiscount"))
            Assert.Equal(Format(20D, "0,0.00"), V.FieldText("txtadditions"))
            ' Additions are 20 / 900 = 2.22%, shown as 2.2. Main tax is 126 / 900 = 14.00%.
            Assert.Equal("2.2", V.FieldText("txtadditionsPrecentage"))
            Assert.Equal("14.00", V.FieldText("txtsalestaxesmainprecentage"))
            ' 900 + 126 - 10 - 50 + 20
            Assert.Equal(Format(986D, "0,0.00"), V.FieldText("txtnet"))
            ' The net 986 has no fraction, so the words carry no second coin part.
            Assert.Equal("الإجمالى فقط تسعمائة وستة وثمانون جنيه لا غير", V.FieldText("txtcaltaf"))
        Finally
            V.Close()
        End Try
    End Sub
#End Region

End Class
