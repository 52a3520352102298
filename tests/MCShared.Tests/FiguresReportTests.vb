Imports MC_Shared
Imports MC_Shared.SystemEnums
Imports SoftexEngine.OptionalParameters
Imports Xunit

''' <summary>
''' One test per report subject of ReportsDB: the rows a test puts in, and the figures the report
''' must give for them through the views and functions of MC.Reports.sql on the stand-in.
''' </summary>
<Collection("Lang")>
Public Class FiguresReportTests

    <Fact>
    Public Sub Clients_AgingAndBalance_NetOfPaymentsDiscountsTaxesAndReturns()
        Dim D As Integer = StartFigures()
        Dim Client As Integer = Master("clients", "branch", -1)
        Dim Invoice As Integer = Doc(EnumDocTypes.Sales_Invoice, D, Client, 0, 1000D)
        Dim Ret As Integer = Doc(EnumDocTypes.Sales_Return, D + 2, Client, 0, 100D)
        ClientMove(Client, D, "document", Invoice, "invoices", 1000D, "movecode", EnumCmovesCodes.SalesDocument)
        ClientMove(Client, D + 1, "document", Invoice, "payments", 300D, "movecode", EnumCmovesCodes.CashPayment)
        ClientMove(Client, D + 1, "document", Invoice, "discount", 20D)
        ClientMove(Client, D + 1, "document", Invoice, "sourcedoc", Invoice, "discount", 50D, "movecode", EnumCmovesCodes.TaxesDiscount)
        ClientMove(Client, D + 2, "document", Ret, "sourcedoc", Invoice, "returned", 100D)

        Dim Aging As DataTable = ReportsDB.GetSalesDocumentsAgingReport(Client, True, False, EnumPaymentStatus.All, New DataStructures.ObjDateFilter, 0, False)
        Assert.Equal("d", Aging.TableName)
        Dim Row As DataRow = Aging.Rows(0)
        Assert.Single(Aging.Rows)
        Assert.Equal(1000D, CDec(Row("invoice")))
        Assert.Equal(530D, CDec(Row("unpaid")))

        Assert.Equal(530D, CDec(RowOf(ReportsDB.GetClientsBalances(_ClientSerial:=Client), "serial", Client)("balance")))
        Assert.Equal(1000D, CDec(RowOf(ReportsDB.GetClientsBalances(TillDate:=D, _ClientSerial:=Client), "serial", Client)("balance")))
    End Sub

    <Fact>
    Public Sub Suppliers_BalancesNowAndOnADay()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = Master("suppliers", "branch", -1)
        Put("suppmoves", "supplier", Supplier, "movedate", D, "invoices", 800D, "payments", 0D, "discount", 0D, "returned", 0D)
        Put("suppmoves", "supplier", Supplier, "movedate", D + 1, "invoices", 0D, "payments", 500D, "discount", 0D, "returned", 0D)
        Put("suppmoves", "supplier", Supplier, "movedate", D + 2, "invoices", 0D, "payments", 0D, "discount", 0D, "returned", 100D)

        Assert.Equal(200D, CDec(RowOf(ReportsDB.GetSuppliersBalances(), "serial", Supplier)("balance")))
        Assert.Equal(300D, CDec(RowOf(ReportsDB.GetSuppliersBalances(TillDate:=D + 1), "serial", Supplier)("balance")))
    End Sub

    <Fact>
    Public Sub Routes_VisitsSuccessAndSales()
        Dim D As Integer = StartFigures()
        Dim Route As Integer = Master("routes")
        Dim Buyer As Integer = Master("clients"), Other As Integer = Master("clients")
        Dim Sold As Integer = Item()
        Put("routemoves", "route", Route, "client", Buyer, "movedate", D, "salesman", 0, "driver", 0, "vehicle", 0, "supervisor", 0)
        Put("routemoves", "route", Route, "client", Other, "movedate", D, "salesman", 0, "driver", 0, "vehicle", 0, "supervisor", 0)
        Move(Doc(EnumDocTypes.Sales_Invoice, D, Buyer, 0, 500D), D, 0, Sold, -2D, 250D)

        Dim Row As DataRow = RowOf(ReportsDB.GetRoutesVisitsPerformanceStats_DataTable(D, D, Route, 0, 0, 0, 0, 0), "route", Route)
        Assert.Equal(2, CInt(Row("visits")))
        Assert.Equal(1, CInt(Row("success")))
        Assert.Equal(50D, CDec(Row("successrate")))
        Assert.Equal(500D, CDec(Row("itemsvalue")))
        Assert.Equal(500D, CDec(Row("netdocvalue")))
        Assert.Equal(1, CInt(Row("itemscount")))
    End Sub

    <Fact>
    Public Sub Stock_PerStoreAndShortageUnderTheMinimum()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = Master("suppliers")
        Dim Lacking As Integer = Item("supplier", Supplier, "minstock", 10D, "orderqty", 20D)
        Dim Enough As Integer = Item("supplier", Supplier, "minstock", 2D, "orderqty", 5D)
        Dim StoreA As Integer = Master("stores", "branch", -1), StoreB As Integer = Master("stores", "branch", -1)
        Dim InDoc As Integer = Doc(EnumDocTypes.Purchase_Invoice, D, Supplier, StoreA, 0D)
        Move(InDoc, D, StoreA, Lacking, 10D, 3D)
        Move(InDoc, D, StoreB, Lacking, 3D, 3D)
        Move(Doc(EnumDocTypes.Sales_Invoice, D + 1, 0, StoreA, 0D), D + 1, StoreA, Lacking, -6D, 5D)
        Move(InDoc, D, StoreA, Enough, 4D, 3D)

        Dim PerStore As DataTable = ReportsDB.GetOneItemInventoryReportOverStores(Lacking, 1, 0)
        Assert.Equal(2, PerStore.Rows.Count)
        Assert.Equal(4D, CDec(RowOf(PerStore, "store", StoreA)("stock")))
        Assert.Equal(3D, CDec(RowOf(PerStore, "store", StoreB)("stock")))

        Dim Shortage As DataTable = ReportsDB.GetShortageInventoryItemsReport(Supplier, 0, 0, 0, 0)
        Assert.Single(Shortage.Rows)
        Dim Row As DataRow = RowOf(Shortage, "serial", Lacking)
        Assert.Equal(7D, CDec(Row("stock")))
        Assert.Equal(10D, CDec(Row("minstock")))
        Assert.Equal(20D, CDec(Row("orderqty")))

        Dim Batches As DataTable = ReportsDB.GetProfit_AllBatches_WithinDate(D, D + 1, New List(Of Integer), 0, 0, Supplier, 0, 0, 0, 0, 0, 0)
        Assert.Single(Batches.Rows)
        Assert.Equal({17D, 51D, 6D, 30D}, {"qtyin", "valuein", "qtyout", "valueout"}.Select(Function(c) CDec(Batches.Rows(0)(c))).ToArray)
    End Sub

    <Fact>
    Public Sub CostCentres_EarnedAndSpent()
        Dim D As Integer = StartFigures()
        Dim CC As Integer = Put("entities", "name", "CC " & CoreSession.CoreKey(), "type", CInt(EnumEntityType.CostCenter), "branch", -1)
        Doc(EnumDocTypes.Sales_Invoice, D, 0, 0, 1000D, "cc", CC)
        Doc(EnumDocTypes.Purchase_Invoice, D, 0, 0, 600D, "cc", CC)
        Put("expenses", "movedate", D, "etype", 0, "amount", 100D, "movetext", "rent", "cc", CC)
        Put("income", "movedate", D, "itype", 0, "amount", 50D, "coinrate", 1D, "movetext", "fee", "cc", CC, "activity", 0)

        Dim Row As DataRow = RowOf(ReportsDB.GetCostCentersProfitReport(D, D, False, 0), "cc", CC)
        Assert.Equal(1050D, CDec(Row("qtyin")))
        Assert.Equal(700D, CDec(Row("qtyout")))
    End Sub

    <Fact>
    Public Sub Safes_StatementFromItsOpeningAndBalance()
        Dim D As Integer = StartFigures()
        Dim Safe As Integer = Master("safes", "branch", -1)
        For Each M As Decimal() In {New Decimal() {D, 1000, 0}, New Decimal() {D + 1, 0, 200}, New Decimal() {D + 5, 300, 0}, New Decimal() {D + 6, 0, 100}}
            Put("safemoves", "safe", Safe, "movedate", CInt(M(0)), "qtyin", M(1), "qtyout", M(2), "code", CoreSession.CoreKey() Mod 1000, "coin", 1, "coinrate", 1D, "movecode", 0)
        Next

        Dim Statement As DataTable = ReportsDB.GetSafeAccountStatment(Safe, D + 5, D + 6, New OptionalInteger(False, 0))
        Assert.Equal(3, Statement.Rows.Count)
        Assert.Equal(800D, CDec(Statement.Compute("sum(qtyin)", "movedate is null")))
        Assert.Equal(1100D, CDec(Statement.Compute("sum(qtyin)", "")))
        Assert.Equal(100D, CDec(Statement.Compute("sum(qtyout)", "")))

        Assert.Equal(1000D, CDec(RowOf(ReportsDB.GetSafesBalancesReport(New OptionalInteger(False, 0)), "serial", Safe)("balance")))
        Assert.Equal(800D, CDec(RowOf(ReportsDB.GetSafesBalancesReport(New OptionalInteger(True, D + 4)), "serial", Safe)("balance")))
    End Sub

    <Fact>
    Public Sub Banks_BalanceAndBalancePerCurrency()
        Dim D As Integer = StartFigures()
        Dim Bank As Integer = Master("banks", "branch", -1)
        Put("bankmoves", "bank", Bank, "movedate", D, "qtyin", 1000D, "qtyout", 0D, "coin", 1, "coinrate", 1D, "movecode", 0)
        Put("bankmoves", "bank", Bank, "movedate", D, "qtyin", 600D, "qtyout", 0D, "coin", 2, "coinrate", 3D, "movecode", 0)
        Put("bankmoves", "bank", Bank, "movedate", D + 1, "qtyin", 0D, "qtyout", 100D, "coin", 1, "coinrate", 1D, "movecode", 0)

        Assert.Equal(1500D, CDec(RowOf(ReportsDB.GetBanksBalancesReport(New OptionalInteger(False, 0)), "serial", Bank)("balance")))
        Dim PerCoin As DataTable = ReportsDB.GetBanksBalances_By_Curruncies_WithExceptionHandling(New OptionalInteger(False, 0), New OptionalInteger(False, 0))
        Assert.Equal(900D, CDec(PerCoin.Select("bank=" & Bank & " and coin=1")(0)("b")))
        Assert.Equal(200D, CDec(PerCoin.Select("bank=" & Bank & " and coin=2")(0)("b")))
    End Sub

    <Fact>
    Public Sub Cheques_VoucherTotalsAndAClientsChequesUnderCollectionAndRejected()
        Dim D As Integer = StartFigures()
        Dim Client As Integer = Master("clients", "branch", -1)
        ClientMove(Client, D, "invoices", 2000D)
        ClientMove(Client, D, "payments", 1000D)
        Dim Guard As Integer = Put("guards", "gtype", CInt(EnumGuardTypes.Rec_guardin), "movecode", CInt(EnumRecGuardsMovesCodes.Clients_Payments_by_checks),
                                   "sidecode", Client, "movedate", D, "code", CoreSession.CoreKey() Mod 100000, "coin", 1, "coinrate", 1D)
        For Each K As Decimal() In {New Decimal() {500, 0, 0}, New Decimal() {300, 1, 0}, New Decimal() {200, 3, 1}}
            Dim Check As Integer = Put("checks", "amount", K(0), "status", CInt(K(1)), "rejected", CInt(K(2)), "checktype", CInt(EnumCheckType.Recievable), "paydate", D + 30, "coin", 1, "coinrate", 1D)
            Put("guardchecks", "guard", Guard, "check", Check)
        Next

        Dim Row As DataRow = RowOf(ReportsDB.GetGuards_ListingReport_DataTable(New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter, EnumGuardTypes.Show_All,
                                                                              New DataStructures.ObjCoinFilter, Client, 0, New List(Of EnumGuardTypes), False), "serial", Guard)
        Assert.Equal(3, CInt(Row("qty")))
        Assert.Equal(1000D, CDec(Row("amount")))

        Row = RowOf(ReportsDB.GetClientsActualBalances(ClientID:=Client), "serial", Client)
        Assert.Equal(1000D, CDec(Row("balance")))
        Assert.Equal(800D, CDec(Row("undercollection")))
        Assert.Equal(200D, CDec(Row("rejected")))
    End Sub

    <Fact>
    Public Sub Loans_BalanceOnADay()
        Dim D As Integer = StartFigures()
        Dim Loan As Integer = Master("loans", "branch", -1)
        Put("loanmoves", "loancode", Loan, "movedate", D, "loan", 1000D, "payment", 0D)
        Put("loanmoves", "loancode", Loan, "movedate", D + 1, "loan", 0D, "payment", 400D)
        Put("loanmoves", "loancode", Loan, "movedate", D + 2, "loan", 0D, "payment", 100D)

        Assert.Equal(600D, CDec(RowOf(ReportsDB.GetLoansBalancesReport(New OptionalInteger(True, D + 1)), "serial", Loan)("balance")))
        Assert.Equal(500D, CDec(RowOf(ReportsDB.GetLoansBalancesReport(New OptionalInteger(False, 0)), "serial", Loan)("balance")))
    End Sub

    <Fact>
    Public Sub POS_CashClosingShortageAndSurplus()
        Dim D As Integer = StartFigures()
        Dim Pos As Integer = Master("pos")
        Dim Client As Integer = Master("clients")
        Dim Lacking As Integer = Put("safemoves", "pos", Pos, "safe", 0, "movedate", D, "movecode", CInt(EnumSafeMovesCodes.Clients), "code", 71, "qtyin", 950D, "qtyout", 0D)
        Dim Over As Integer = Put("safemoves", "pos", Pos, "safe", 0, "movedate", D, "movecode", CInt(EnumSafeMovesCodes.Clients), "code", 72, "qtyin", 520D, "qtyout", 0D)
        ClientMove(Client, D, "safemove", Lacking, "payments", 950D, "discount", 50D)
        ClientMove(Client, D, "safemove", Over, "payments", 520D, "discount", -20D)

        Dim Closing As DataTable = ReportsDB.GetPOSReviseReport_CashClosingBalance(D, D, Pos)
        Assert.Equal(2, Closing.Rows.Count)
        Assert.Equal(50D, CDec(RowOf(Closing, "safemove", Lacking)("shortage")))
        Assert.Equal(0D, CDec(RowOf(Closing, "safemove", Lacking)("surplus")))
        Assert.Equal(20D, CDec(RowOf(Closing, "safemove", Over)("surplus")))
        Assert.Equal(950D, CDec(RowOf(Closing, "safemove", Lacking)("payments")))
    End Sub

    <Fact>
    Public Sub LCs_ExpensesCustomsAndCostTillADay()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = Master("suppliers")
        Dim Contract As Integer = Put("ImContracts", "name", "C" & CoreSession.CoreKey(), "supplier", Supplier, "coin", 1, "coinrate", 1D, "movedate", D, "status", 1)
        Dim LC As Integer = Put("IMLCs", "name", "LC" & CoreSession.CoreKey(), "imcontract", Contract, "coinrate", 1D, "status", 1)
        Put("IMExpMoves", "lc", LC, "movedate", D, "amount", 300D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses))
        Put("IMExpMoves", "lc", LC, "movedate", D, "amount", 200D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
        Put("IMExpMoves", "lc", LC, "movedate", D + 9, "amount", 999D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
        Doc(EnumDocTypes.Importing_SupplierPurchaseInvoice, D, Supplier, 0, 5000D, "basedocument", LC)

        Dim Row As DataRow = RowOf(ReportsDB.GetLCsBalancesReport_TillDate(D + 1, Supplier, New OptionalInteger(False, 0), 0, LC, EnumStatus.ShowAll), "serial", LC)
        Assert.Equal(300D, CDec(Row("expenses")))
        Assert.Equal(200D, CDec(Row("customs")))
        Assert.Equal(0D, CDec(Row("salestaxes")))
        Assert.Equal(5000D, CDec(Row("cost")))
    End Sub

    <Fact>
    Public Sub Rentals_ContractsTotalPerSide()
        Dim D As Integer = StartFigures()
        Dim Client As Integer = Master("clients")
        Dim Car As Integer = Master("vehicles")
        For Each Contract As Object() In {New Object() {300D, 1, 1}, New Object() {200D, 1, 1}, New Object() {70D, 2, 1}, New Object() {40D, 1, 3}}
            Put("rentalcontracts", "client", Client, "sidetype", CInt(EnumEntityType.Vehicles), "sidecode", Car, "amount", Contract(0), "coin", Contract(1), "contractstatus", Contract(2), "fromdate", D, "todate", D + 3)
        Next

        Dim All As DataTable = ReportsDB.GetRentalContractsSummaryReport(EnumEntityType.Vehicles, 1, New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter,
                                                                         Client, 0, Shared_RentalContractsCode.EnumRentalContractStatus._ShowAll, 0, 0)
        Assert.Equal(540D, CDec(RowOf(All, "sidecode", Car)("amount")))
        Dim Running As DataTable = ReportsDB.GetRentalContractsSummaryReport(EnumEntityType.Vehicles, 1, New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter,
                                                                             Client, 0, Shared_RentalContractsCode.EnumRentalContractStatus.Running, 0, 0)
        Assert.Equal(500D, CDec(RowOf(Running, "sidecode", Car)("amount")))
    End Sub

End Class
