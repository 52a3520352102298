Imports MC_Shared
Imports Xunit

''' <summary>
''' One test per view DAO of 003: rows put in through the table DAOs (or, for tables no DAO in the
''' build keeps, straight in), then read back through the view DAO's own GetDataTable, plain and
''' paged, with the columns the view joins or sums.
''' </summary>
Public Class DaoViewTests

#Region "Rows the views read"
    ''' <summary>
    ''' Adds a document through Documents_DAO and returns the serial that Added yields. K goes in as
    ''' the third argument, which the view tests later read back as DocumentCode. Store defaults to
    ''' 0 unless a test needs a store name joined in. The date, 45000, and most other arguments are
    ''' fixed.
    ''' </summary>
    Private Function NewDocument(ByVal K As Integer, ByVal Client As Integer, Optional ByVal Store As Integer = 0) As Integer
        Using D As New Documents_DAO(ConStr, DBName)
            Return Added(D.SaveData(0, 45000, K, 1, Store, Client, 100D, 0D, 0D, 0D, "", 1, "doc " & K, 0, 0, 1, 0, Now, 0, 0D, 0D, 45030, 0, 0D, 0, 0, 1, 1D, 0, 0, "", "", 0D, 0, 0, 0D))
        End Using
    End Function

    ''' <summary>A client move (invoices, payments) on a document.</summary>
    Private Sub NewCmove(ByVal Client As Integer, ByVal Document As Integer, ByVal Invoices As Decimal, ByVal Payments As Decimal, Optional ByVal Safemove As Integer = 0)
        ' Both the move's date (45001) and its other settings are fixed. The client-balance view
        ' test expects exactly that date as LastTransDatex.
        Using D As New Cmoves_DAO(ConStr, DBName)
            Added(D.SaveData(0, 45001, Client, Document, Safemove, "move", Invoices, Payments, 0D, 0D, 1, 0, 0, 0, 0, 0, Now, 0, 1, 1D, 0, 0, 1))
        End Using
    End Sub

    ''' <summary>A portfolio voucher holding one cheque of 250.</summary>
    Private Sub NewGuardWithCheck(ByVal K As Integer, ByRef Guard As Integer, ByRef Check As Integer)
        ' The voucher is saved first so that its serial exists for the link row below. The
        ' cheque's manual number is "M" & K, which
        ' GuardChecksView_DAO_reads_each_cheque_of_a_voucher reads back as Manualno.
        Using G As New Guards_DAO(ConStr, DBName)
            Guard = Added(G.SaveData(0, 45000, 1, K, "", 1, 1, 7, "side " & K, "receipt", "text", 0, 0, 0, 1, 1D))
        End Using
        Using C As New Checks_DAO(ConStr, DBName)
            Check = Added(C.SaveData(0, 45100, 250D, "payer", "bank", 0, 0, 1, "", "M" & K, 0, 0, "", 0, 1, 1D))
        End Using
        ' The voucher and cheque are joined through a guardchecks row inserted directly, since no
        ' DAO is used for that table. The views that total or list a voucher's cheques reach the
        ' cheque only through this link.
        InsertRow("guardchecks", "guard", Guard, "check", Check)
    End Sub
#End Region

    <Fact>
    Public Sub Docs_View_DAO_reads_document_lines_with_their_document_and_item()
        ' NewKey gives this test its own number; the names, codes and document number built from
        ' it set this test's rows apart from rows other tests leave in the same database.
        Dim K As Integer = NewKey()
        Dim Doc As Integer = NewDocument(K, 0)
        Dim Item As Integer = InsertRow("Items", "Name", "item " & K, "Code", "C" & K)
        ' The document line links the document and the item by their serials. The view must join
        ' both to supply DocumentCode and ItemName.
        Dim Line As Integer = InsertRow("docs", "Document", Doc, "Itemcode", Item, "Qty", 3D, "Price", 10D)
        Using V As New Docs_View_DAO(ConStr, DBName)
            ' ListsAndPages is the plain-and-paged check. Listed then selects the single row by
            ' its key, and the view's result table is read from the "d0" table of the returned
            ' set.
            ListsAndPages(V, Line)
            Dim Row As DataRow = Listed(V, "Serial", Line).Tables("d0").Rows(0)
            Assert.Equal(K, CInt(Row("DocumentCode")))
            Assert.Equal("item " & K, CStr(Row("ItemName")))
            Assert.Equal(3D, CDec(Row("Qty")))
        End Using
    End Sub

    <Fact>
    Public Sub DocumentsView_DAO_reads_documents_with_their_payments()
        Dim K As Integer = NewKey()
        ' A store row is needed so that the view has a Storename to join. NewDocument passes it as
        ' the Store argument.
        Dim Store As Integer = InsertRow("stores", "Name", "store " & K)
        Dim Doc As Integer = NewDocument(K, 0, Store)
        NewCmove(0, Doc, 100D, 0D)
        ' The first move invoices 100. The second pays 40 and passes Safemove 9. The test expects
        ' that payment to count both in TotalPayments and in CashPayments, and UnpaidAmount to be
        ' 100 − 40 = 60.
        NewCmove(0, Doc, 0D, 40D, 9)
        Using V As New DocumentsView_DAO(ConStr, DBName)
            ListsAndPages(V, Doc)
            Dim Row As DataRow = Listed(V, "Serial", Doc).Tables("d0").Rows(0)
            Assert.Equal("store " & K, CStr(Row("Storename")))
            Assert.Equal(40D, CDec(Row("TotalPayments")))
            Assert.Equal(40D, CDec(Row("CashPayments")))
            Assert.Equal(60D, CDec(Row("UnpaidAmount")))
        End Using
    End Sub

    <Fact>
    Public Sub GuardsView_DAO_reads_vouchers_with_their_cheques_total()
        Dim Guard, Check As Integer
        NewGuardWithCheck(NewKey(), Guard, Check)
        Using V As New GuardsView_DAO(ConStr, DBName)
            ' The voucher holds one cheque of 250, so the view's Amount is 250 and its Qty, the
            ' number of cheques, is 1.
            ListsAndPages(V, Guard)
            Dim Row As DataRow = Listed(V, "Serial", Guard).Tables("d0").Rows(0)
            Assert.Equal(250D, CDec(Row("Amount")))
            Assert.Equal(1, CInt(Row("Qty")))
        End Using
    End Sub

    <Fact>
    Public Sub GuardChecksView_DAO_reads_each_cheque_of_a_voucher()
        Dim K As Integer = NewKey(), Guard, Check As Integer
        NewGuardWithCheck(K, Guard, Check)
        Using V As New GuardChecksView_DAO(ConStr, DBName)
            ' This view is keyed by CheckSerial rather than Serial. The column name is passed to
            ' both ListsAndPages and Listed.
            ListsAndPages(V, Check, "CheckSerial")
            Dim Row As DataRow = Listed(V, "CheckSerial", Check).Tables("d0").Rows(0)
            Assert.Equal(Guard, CInt(Row("Guard")))
            Assert.Equal("M" & K, CStr(Row("Manualno")))
        End Using
    End Sub

    <Fact>
    Public Sub ItemMoves_View_DAO_reads_item_moves_with_their_document_and_item()
        Dim K As Integer = NewKey()
        Dim Doc As Integer = NewDocument(K, 0)
        Dim Item As Integer = InsertRow("Items", "Name", "item " & K, "Code", "I" & K)
        ' The item move is inserted directly with its document and item. DocumentCode in the view
        ' must come back as K, and Code as "I" & K.
        Dim Move As Integer = InsertRow("Itemmoves", "Document", Doc, "Itemcode", Item, "Qtyin", 5D, "Movedate", 45000)
        Using V As New ItemMoves_View_DAO(ConStr, DBName)
            ListsAndPages(V, Move)
            Dim Row As DataRow = Listed(V, "Serial", Move).Tables("d0").Rows(0)
            Assert.Equal(K, CInt(Row("DocumentCode")))
            Assert.Equal("I" & K, CStr(Row("Code")))
        End Using
    End Sub

    <Fact>
    Public Sub MCUsersLog_QuickView_DAO_reads_the_log_with_its_day()
        Dim K As Integer = NewKey()
        ' The insert supplies no date column. The expected Movedate is therefore getdatex of the
        ' current time, which means the view must report the day on which the row was written.
        Dim Log As Integer = InsertRow("MCUsersLogs", "Scode", 1, "Entitytype", 2, "Sidecode", K, "Details", "d", "Actioncategory", 2, "Actiontype", 0, "Userremarks", "why " & K)
        Using V As New MCUsersLog_QuickView_DAO(ConStr, DBName)
            ListsAndPages(V, Log)
            Dim Row As DataRow = Listed(V, "Serial", Log).Tables("d0").Rows(0)
            Assert.Equal("why " & K, CStr(Row("Userremarks")))
            Assert.Equal(SoftexEngine.Softex_Library_Variables_and_Routines.getdatex(Now), CInt(Row("Movedate")))
        End Using
    End Sub

    <Fact>
    Public Sub SalesInvoicesTotalView_DAO_reads_invoices_with_what_is_unpaid()
        Dim K As Integer = NewKey()
        Dim Client As Integer = InsertRow("Clients", "Name", "client " & K)
        Dim Doc As Integer = NewDocument(K, Client)
        ' Of the two moves on this client's document, one invoices 100 and one pays 30. The view
        ' must show 100 as Invoice and 100 − 30 = 70 as Unpaid.
        NewCmove(Client, Doc, 100D, 0D)
        NewCmove(Client, Doc, 0D, 30D)
        Using V As New SalesInvoicesTotalView_DAO(ConStr, DBName)
            ' Rows of this view are keyed by Docserial, the document's serial.
            ListsAndPages(V, Doc, "Docserial")
            Dim Row As DataRow = Listed(V, "Docserial", Doc).Tables("d0").Rows(0)
            Assert.Equal("client " & K, CStr(Row("Clientname")))
            Assert.Equal(100D, CDec(Row("Invoice")))
            Assert.Equal(70D, CDec(Row("Unpaid")))
        End Using
    End Sub

    <Fact>
    Public Sub ViewResKitchenDisplayUnitMoves_reads_the_open_orders_for_each_kitchen_unit()
        Dim K As Integer = NewKey(), Unit, Table As Integer
        Using U As New ResKitchenDisplayUnits_DAO(ConStr, DBName)
            Unit = Added(U.SaveData(0, "kitchen " & K, 1, 1, "1234", 1, 0, 0))
        End Using
        Using T As New Res_Tables_DAO(ConStr, DBName)
            Table = Added(T.SaveData(0, "table " & K, 1, 1, 1, 1, 4, "", 0))
        End Using
        ' The two orders sit on the same table. This one has Document 0, which the test treats as
        ' open, so it must appear under the kitchen unit.
        Dim Order As Integer = InsertRow("Res_TableMoves", "Restable", Table, "Status", 0, "Itemcode", 0, "Qty", 2D, "Price", 5D, "Document", 0)
        ' This order has Document 7, so the view must leave it out. The last assertion checks that
        ' looking it up by TableOrderItemSerial returns no rows.
        Dim Closed As Integer = InsertRow("Res_TableMoves", "Restable", Table, "Status", 0, "Itemcode", 0, "Qty", 1D, "Price", 5D, "Document", 7)
        Using V As New ViewResKitchenDisplayUnitMoves(ConStr, DBName)
            Dim Rows As DataTable = Listed(V, "KitchenUnit", Unit).Tables("d0")
            ' Rows from other tests may also be listed under this kitchen unit, so only the rows
            ' for this test's table are kept. Exactly one is expected, the open order.
            Dim Mine = Rows.Select("Restable=" & Table)
            Assert.Single(Mine)
            Assert.Equal(Order, CInt(Mine(0)("TableOrderItemSerial")))
            Assert.Equal("table " & K, CStr(Mine(0)("TableName")))
            Assert.Equal(0, CInt(Listed(V, "TableOrderItemSerial", Closed).Tables("d0").Rows.Count))
        End Using
    End Sub

    <Fact>
    Public Sub View_IMLCsBasicData_DAO_reads_letters_of_credit_with_their_contract()
        Dim K As Integer = NewKey(), Contract As Integer
        Using C As New ImContracts_DAO(ConStr, DBName)
            ' Among the contract's values, the last argument, 5, is what the LC view is expected
            ' to report as Supplier.
            Contract = Added(C.SaveData(0, 1, 45000, 1, 1D, "", "contract " & K, "C" & K, 1, 5))
        End Using
        Dim Lc As Integer = InsertRow("IMLCs", "Name", "lc " & K, "Imcontract", Contract, "Status", 1)
        Using V As New View_IMLCsBasicData_DAO(ConStr, DBName)
            ' The LC is found by Lcserial, and the view must carry the contract's name and
            ' supplier through the Imcontract link.
            ListsAndPages(V, Lc, "Lcserial")
            Dim Row As DataRow = Listed(V, "Lcserial", Lc).Tables("d0").Rows(0)
            Assert.Equal("contract " & K, CStr(Row("Contractname")))
            Assert.Equal(5, CInt(Row("Supplier")))
        End Using
    End Sub

    <Fact>
    Public Sub View_ItemsPrices_DAO_reads_price_offers_with_their_item()
        Dim K As Integer = NewKey(), Offer As Integer
        Dim Item As Integer = InsertRow("Items", "Name", "item " & K, "Code", "P" & K)
        Using P As New ItemPrices_DAO(ConStr, DBName)
            ' The price offer is saved against the item's serial. The view joins the item in and
            ' returns its name as Name and its code as ItemMainCode.
            Offer = Added(P.SaveData(0, 45000, 45100, Item, 1, 9.5D, 1D, 10D, "box", 0D, 0, 0, 0))
        End Using
        Using V As New View_ItemsPrices_DAO(ConStr, DBName)
            ListsAndPages(V, Offer)
            Dim Row As DataRow = Listed(V, "Serial", Offer).Tables("d0").Rows(0)
            Assert.Equal("item " & K, CStr(Row("Name")))
            Assert.Equal("P" & K, CStr(Row("ItemMainCode")))
        End Using
    End Sub

    <Fact>
    Public Sub View_LCs_DetailedStatments_DAO_reads_an_LC_statement()
        Dim K As Integer = NewKey()
        Using E As New IMExpMoves_DAO(ConStr, DBName)
            ' K is passed as the third argument and is then used as the Lc key of the statement
            ' view. The amount 2.5 must come back as Expense.
            Added(E.SaveData(0, 45000, K, "customs", 2.5D, 1, 2D, 1, 0, 0, 0, 0, 0, 0, 0, 0))
        End Using
        Using V As New View_LCs_DetailedStatments_DAO(ConStr, DBName)
            ListsAndPages(V, K, "Lc")
            Assert.Equal(2.5D, CDec(Listed(V, "Lc", K).Tables("d0").Rows(0)("Expense")))
        End Using
    End Sub

    <Fact>
    Public Sub View_WebAccess_Clients_DAO_reads_clients_with_their_balance()
        Dim K As Integer = NewKey()
        Dim City As Integer = InsertRow("cities", "Name", "city " & K)
        ' The client needs a city so that the view can return CityName.
        Dim Client As Integer = InsertRow("Clients", "Name", "client " & K, "City", City, "Status", 1)
        ' NewCmove is called with Document 0, so these moves belong to no document. Invoices of
        ' 100 less payments of 25 give the expected Balance of 75, and both moves carry date
        ' 45001, which is expected as LastTransDatex.
        NewCmove(Client, 0, 100D, 0D)
        NewCmove(Client, 0, 0D, 25D)
        Using V As New View_WebAccess_Clients_DAO(ConStr, DBName)
            ListsAndPages(V, Client)
            Dim Row As DataRow = Listed(V, "Serial", Client).Tables("d0").Rows(0)
            Assert.Equal("city " & K, CStr(Row("CityName")))
            Assert.Equal(75D, CDec(Row("Balance")))
            Assert.Equal(45001, CInt(Row("LastTransDatex")))
        End Using
    End Sub

    <Fact>
    Public Sub View_WebAccess_Suppliers_DAO_reads_suppliers_with_their_balance()
        Dim K As Integer = NewKey()
        Dim Supplier As Integer = InsertRow("suppliers", "Name", "supplier " & K, "Status", 1)
        Using M As New Suppmoves_DAO(ConStr, DBName)
            ' A single supplier move holds both 80 and 30 with date 45002. The test expects
            ' Balance 80 − 30 = 50, and that date as LastTransDatex.
            Added(M.SaveData(0, 45002, Supplier, 0, 0, "bill", 80D, 30D, 0D, 0D, 1, 0, 0, 0, 0, 0, 0, 1, 1D, 0, 0, 1))
        End Using
        Using V As New View_WebAccess_Suppliers_DAO(ConStr, DBName)
            ListsAndPages(V, Supplier)
            Dim Row As DataRow = Listed(V, "Serial", Supplier).Tables("d0").Rows(0)
            Assert.Equal(50D, CDec(Row("Balance")))
            Assert.Equal(45002, CInt(Row("LastTransDatex")))
        End Using
    End Sub

End Class
