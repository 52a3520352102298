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

    ''' <summary>
    ''' Three client moves fall after the invoice day, so the balance on that day must differ from
    ''' the current one. All five ledger moves point at the one invoice, through document or
    ''' sourcedoc, so each one lowers what the aging report leaves unpaid on it.
    ''' </summary>
    <Fact>
    Public Sub Clients_AgingAndBalance_NetOfPaymentsDiscountsTaxesAndReturns()
        ' D is the first of the days owned by this test; the later moves sit at D + 1 and D + 2.
        Dim D As Integer = StartFigures()
        Dim Client As Integer = FigMaster("clients", "branch", -1)
        Dim Invoice As Integer = FigDoc(EnumDocTypes.Sales_Invoice, D, Client, 0, 1000D)
        Dim Ret As Integer = FigDoc(EnumDocTypes.Sales_Return, D + 2, Client, 0, 100D)
        FigClientMove(Client, D, "document", Invoice, "invoices", 1000D, "movecode", EnumCmovesCodes.SalesDocument)
        FigClientMove(Client, D + 1, "document", Invoice, "payments", 300D, "movecode", EnumCmovesCodes.CashPayment)
        ' This discount keeps the default movecode of 0 and no sourcedoc, yet the expected 530
        ' only works out if it is subtracted too.
        FigClientMove(Client, D + 1, "document", Invoice, "discount", 20D)
        FigClientMove(Client, D + 1, "document", Invoice, "sourcedoc", Invoice, "discount", 50D, "movecode", EnumCmovesCodes.TaxesDiscount)
        FigClientMove(Client, D + 2, "document", Ret, "sourcedoc", Invoice, "returned", 100D)

        ' Unpaid is traced as 1000 - 300 paid - 20 discount - 50 taxes discount - 100 returned =
        ' 530.
        Dim Aging As DataTable = ReportsDB.GetSalesDocumentsAgingReport(Client, True, False, EnumPaymentStatus.All, New DataStructures.ObjDateFilter, 0, False)
        Assert.Equal("d", Aging.TableName)
        ' The row is read before the single-row check, so a report that came back empty fails here
        ' on the index rather than on Assert.Single.
        Dim Row As DataRow = Aging.Rows(0)
        Assert.Single(Aging.Rows)
        Assert.Equal(1000D, CDec(Row("invoice")))
        Assert.Equal(530D, CDec(Row("unpaid")))

        ' Without a day, every move counts, giving 530. With TillDate D, only the invoice move on
        ' D is included, giving 1000.
        Assert.Equal(530D, CDec(FigRow(ReportsDB.GetClientsBalances(_ClientSerial:=Client), "serial", Client)("balance")))
        Assert.Equal(1000D, CDec(FigRow(ReportsDB.GetClientsBalances(TillDate:=D, _ClientSerial:=Client), "serial", Client)("balance")))
    End Sub

    ''' <summary>
    ''' These supplier moves are rows inserted straight into suppmoves, with no document behind
    ''' them.
    ''' </summary>
    <Fact>
    Public Sub Suppliers_BalancesNowAndOnADay()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = FigMaster("suppliers", "branch", -1)
        FigPut("suppmoves", "supplier", Supplier, "movedate", D, "invoices", 800D, "payments", 0D, "discount", 0D, "returned", 0D)
        FigPut("suppmoves", "supplier", Supplier, "movedate", D + 1, "invoices", 0D, "payments", 500D, "discount", 0D, "returned", 0D)
        FigPut("suppmoves", "supplier", Supplier, "movedate", D + 2, "invoices", 0D, "payments", 0D, "discount", 0D, "returned", 100D)

        ' Now the balance is 800 - 500 - 100 = 200. Up to D + 1 the return of D + 2 is left out,
        ' giving 800 - 500 = 300.
        Assert.Equal(200D, CDec(FigRow(ReportsDB.GetSuppliersBalances(), "serial", Supplier)("balance")))
        Assert.Equal(300D, CDec(FigRow(ReportsDB.GetSuppliersBalances(TillDate:=D + 1), "serial", Supplier)("balance")))
        ' An invoice with nothing paid on it yet is among the unpaid ones.
        Dim Invoice As Integer = FigDoc(EnumDocTypes.Purchase_Invoice, D, Supplier, 0, 400D)
        ' Both range filters are left at their defaults, and the supplier is the only narrowing.
        Dim Unpaid As DataTable = ReportsDB.GetDetailedPurchasesDocumentsDueDateSituationReport(New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter, Supplier, False,
                                                                                              New List(Of Integer), False, False, New OptionalInteger(False, 0), False, True)
        ' The suppmoves above are not tied to this document, so its net stays at the full 400.
        Assert.Equal(400D, CDec(FigRow(Unpaid, "serial", Invoice)("net")))
    End Sub

    ''' <summary>
    ''' There are two visits on the same day, and only the buyer gets a sales document on that day.
    ''' </summary>
    <Fact>
    Public Sub Routes_VisitsSuccessAndSales()
        Dim D As Integer = StartFigures()
        Dim Route As Integer = FigMaster("routes")
        Dim Buyer As Integer = FigMaster("clients"), Other As Integer = FigMaster("clients")
        Dim Sold As Integer = FigItem(), Unsold As Integer = FigItem()
        FigPut("routemoves", "route", Route, "client", Buyer, "movedate", D, "salesman", 0, "driver", 0, "vehicle", 0, "supervisor", 0)
        FigPut("routemoves", "route", Route, "client", Other, "movedate", D, "salesman", 0, "driver", 0, "vehicle", 0, "supervisor", 7)
        ' The sale's move uses store 0, while the route figures key on the document's client and
        ' day.
        FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D, Buyer, 0, 500D), D, 0, Sold, -2D, 250D)

        ' The success rate is 1 success out of 2 visits = 50. The items value is the 2 units at
        ' 250 each, which makes 500 and matches the document amount.
        Dim Row As DataRow = FigRow(ReportsDB.GetRoutesVisitsPerformanceStats_DataTable(D, D, Route, 0, 0, 0, 0, 0), "route", Route)
        Assert.Equal(2, CInt(Row("visits")))
        Assert.Equal(1, CInt(Row("success")))
        Assert.Equal(50D, CDec(Row("successrate")))
        Assert.Equal(500D, CDec(Row("itemsvalue")))
        Assert.Equal(500D, CDec(Row("netdocvalue")))
        Assert.Equal(1, CInt(Row("itemscount")))
        ' One supervisor's visits only.
        Assert.Equal(1, CInt(FigRow(ReportsDB.GetRoutesVisitsPerformanceStats_DataTable(D, D, Route, 0, 0, 7, 0, 0), "route", Route)("visits")))
        ' The salesman's sales per client; no document type named means every type.
        Assert.Equal(500D, CDec(FigRow(ReportsDB.GetSalesMan_TotalsSalesReport_PerClients(D, D, New List(Of Integer), 0, False), "sidecode", Buyer)("total")))

        ' Visit by visit, on an item: the sales documents that hold it.
        Row = FigRow(ReportsDB.GetDetailedRouteMovesVisitsReports(D, D, Route, 0, 0, 0, 0, 0, 0, 0, 0, Sold, True, True), "client", Buyer)
        ' The row for the visit that holds the chosen item reports its document value, its items
        ' value and the 2 units moved.
        Assert.Equal({500D, 500D, 2D}, {"docvalue", "itemsvalue", "itemsqty"}.Select(Function(c) CDec(Row(c))).ToArray)
        ' On the item that was not sold, the buyer's visit still has a row, but its document value
        ' is 0.
        Assert.Equal(0D, CDec(FigRow(ReportsDB.GetDetailedRouteMovesVisitsReports(D, D, Route, 0, 0, 0, 0, 0, 0, 0, 0, Unsold, True, True), "client", Buyer)("docvalue")))
    End Sub

    ''' <summary>
    ''' One item, Lacking, falls under its minimum and one, Enough, does not. This shows that the
    ''' shortage report compares stock against minstock for each item.
    ''' </summary>
    <Fact>
    Public Sub Stock_PerStoreAndShortageUnderTheMinimum()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = FigMaster("suppliers")
        Dim Lacking As Integer = FigItem("supplier", Supplier, "minstock", 10D, "orderqty", 20D)
        Dim Enough As Integer = FigItem("supplier", Supplier, "minstock", 2D, "orderqty", 5D)
        Dim StoreA As Integer = FigMaster("stores", "branch", -1), StoreB As Integer = FigMaster("stores", "branch", -1)
        ' The document's header names StoreA, yet one of its moves goes to StoreB. The per-store
        ' figures follow the store on each move.
        Dim InDoc As Integer = FigDoc(EnumDocTypes.Purchase_Invoice, D, Supplier, StoreA, 0D)
        FigMove(InDoc, D, StoreA, Lacking, 10D, 3D)
        FigMove(InDoc, D, StoreB, Lacking, 3D, 3D)
        FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 1, 0, StoreA, 0D), D + 1, StoreA, Lacking, -6D, 5D)
        FigMove(InDoc, D, StoreA, Enough, 4D, 3D)

        ' StoreA holds 10 - 6 = 4, StoreB holds 3, and the report gives one row for each of the
        ' two stores.
        Dim PerStore As DataTable = ReportsDB.GetOneItemInventoryReportOverStores(Lacking, 1, 0)
        Assert.Equal(2, PerStore.Rows.Count)
        Assert.Equal(4D, CDec(FigRow(PerStore, "store", StoreA)("stock")))
        Assert.Equal(3D, CDec(FigRow(PerStore, "store", StoreB)("stock")))
        ' Unmoved for two days after, with its last move the day's sale.
        Dim Idle As DataTable = ReportsDB.GetNoMovementItemsReportDataTable(D + 2, D + 3, StoreA, Supplier, 0, 0, 0, CoreSession.CoreConStr())
        ' The sale on D + 1 is the last move within StoreA, so it supplies lastdate for the idle
        ' window from D + 2 to D + 3.
        Assert.Equal(D + 1, CInt(FigRow(Idle, "serial", Lacking)("lastdate")))

        ' Lacking has a total of 4 + 3 = 7 across stores, which is under its 10, so it is listed.
        ' Enough has 4, which is not under 2, so the report holds only one row.
        Dim Shortage As DataTable = ReportsDB.GetShortageInventoryItemsReport(Supplier, 0, 0, 0, 0)
        Assert.Single(Shortage.Rows)
        Dim Row As DataRow = FigRow(Shortage, "serial", Lacking)
        Assert.Equal(7D, CDec(Row("stock")))
        Assert.Equal(10D, CDec(Row("minstock")))
        Assert.Equal(20D, CDec(Row("orderqty")))
        ' AttachItemData adds name and code to the rows already in Shortage, so the Row fetched
        ' above can be read for them afterwards.
        FastCache.AttachItemData(Shortage, OfflineStorageModule.GetItemsTbl("", "", False, False), "serial", True, True)
        Assert.Equal(CoreSession.CoreSql("select name + '|' + code from items where serial=@s", "@s", Lacking), Row("name") & "|" & Row("code"))

        ' No move is given a batchno, and the report gives a single row covering all of them.
        Dim Batches As DataTable = ReportsDB.GetProfit_AllBatches_WithinDate(D, D + 1, New List(Of Integer), 0, 0, Supplier, 0, 0, 0, 0, 0, 0)
        Assert.Single(Batches.Rows)
        ' The expected figures are 10 + 3 + 4 = 17 in at 3, giving 51, and 6 out at 5, giving 30.
        Assert.Equal({17D, 51D, 6D, 30D}, {"qtyin", "valuein", "qtyout", "valueout"}.Select(Function(c) CDec(Batches.Rows(0)(c))).ToArray)
    End Sub

    ''' <summary>
    ''' These documents carry no item moves and use store 0. Only their cc column and amount count
    ''' toward the centre.
    ''' </summary>
    <Fact>
    Public Sub CostCentres_EarnedAndSpent()
        Dim D As Integer = StartFigures()
        Dim CC As Integer = FigPut("entities", "name", "CC " & CoreSession.CoreKey(), "type", CInt(EnumEntityType.CostCenter), "branch", -1)
        FigDoc(EnumDocTypes.Sales_Invoice, D, 0, 0, 1000D, "cc", CC)
        FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, 0, 600D, "cc", CC)
        FigPut("expenses", "movedate", D, "etype", 0, "amount", 100D, "movetext", "rent", "cc", CC)
        FigPut("income", "movedate", D, "itype", 0, "amount", 50D, "coinrate", 1D, "movetext", "fee", "cc", CC, "activity", 0)

        ' Earned is the 1000 sale plus the 50 of income, which gives 1050. Spent is the 600
        ' purchase plus the 100 expense, which gives 700.
        Dim Row As DataRow = FigRow(ReportsDB.GetCostCentersProfitReport(D, D, False, 0), "cc", CC)
        Assert.Equal(1050D, CDec(Row("qtyin")))
        Assert.Equal(700D, CDec(Row("qtyout")))
    End Sub

    ''' <summary>
    ''' Both in and out happen before the statement window, so they have to fold into a single
    ''' opening row.
    ''' </summary>
    <Fact>
    Public Sub Safes_StatementFromItsOpeningAndBalance()
        Dim D As Integer = StartFigures()
        Dim Safe As Integer = FigMaster("safes", "branch", -1)
        ' Each row of the array lists day, in, out and movecode as Decimals, and CInt turns the
        ' day and code back into integers for the insert.
        For Each M As Decimal() In {New Decimal() {D, 1000, 0, CInt(EnumSafeMovesCodes.Starting_Balance)}, New Decimal() {D + 1, 0, 200, 0}, New Decimal() {D + 5, 300, 0, 0}, New Decimal() {D + 6, 0, 100, 0}}
            FigPut("safemoves", "safe", Safe, "movedate", CInt(M(0)), "qtyin", M(1), "qtyout", M(2), "code", CoreSession.CoreKey() Mod 1000, "coin", 1, "coinrate", 1D, "movecode", CInt(M(3)), "sidecode", 0)
        Next

        ' For D + 5 to D + 6 there are 3 rows: an opening row with a null movedate holding 1000 -
        ' 200 = 800, then 300 in and 100 out.
        Dim Statement As DataTable = ReportsDB.GetSafeAccountStatment(Safe, D + 5, D + 6, New OptionalInteger(False, 0))
        Assert.Equal(3, Statement.Rows.Count)
        Assert.Equal(800D, CDec(Statement.Compute("sum(qtyin)", "movedate is null")))
        ' The sum of qtyin includes the opening row: 800 + 300 = 1100.
        Assert.Equal(1100D, CDec(Statement.Compute("sum(qtyin)", "")))
        Assert.Equal(100D, CDec(Statement.Compute("sum(qtyout)", "")))

        ' Without a day the balance is 1000 - 200 + 300 - 100 = 1000. Up to D + 4 it is 1000 - 200
        ' = 800.
        Assert.Equal(1000D, CDec(FigRow(ReportsDB.GetSafesBalancesReport(New OptionalInteger(False, 0)), "serial", Safe)("balance")))
        Assert.Equal(800D, CDec(FigRow(ReportsDB.GetSafesBalancesReport(New OptionalInteger(True, D + 4)), "serial", Safe)("balance")))

        ' The cash summary shows the opening balance as one, not as a supplier's.
        Dim Summary As DataTable = ReportsDB.GetTransSummaryReport(New DataStructures.ObjRangeFilter(True, D, D + 6), True, False, False, False, 0, Safe, 0)
        ' FigRow joins column and value into a Select filter, so a text value must bring its own
        ' single quotes.
        Assert.Equal(1000D, CDec(FigRow(Summary, "subgroup", "'رصيد أول المدة'")("qtyin")))
        ' A transfer from a safe whose name has an apostrophe.
        Dim Other As Integer = FigPut("safes", "name", "Ali's safe " & CoreSession.CoreKey(), "status", 1, "branch", -1)
        ' sidecode points at the other safe. The code has to handle the apostrophe in that safe's
        ' name.
        FigPut("safemoves", "safe", Safe, "movedate", D + 7, "qtyin", 70D, "qtyout", 0D, "code", CoreSession.CoreKey() Mod 1000, "coin", 1, "coinrate", 1D, "movecode", 54, "sidecode", Other)
        ' Only D + 7 is in range, so the only money in is the 70 from the transfer.
        Summary = ReportsDB.GetTransSummaryReport(New DataStructures.ObjRangeFilter(True, D + 7, D + 7), True, False, False, False, 0, Safe, 0)
        Assert.Equal(70D, CDec(FigRow(Summary, "subgroup", "'تحويلات نقدية بين حسابات الصندوق'")("qtyin")))
    End Sub

    ''' <summary>
    ''' The coin 2 move has a rate of 3, so the two reports can only agree if one of them sums
    ''' amounts as stored and the other converts them.
    ''' </summary>
    <Fact>
    Public Sub Banks_BalanceAndBalancePerCurrency()
        Dim D As Integer = StartFigures()
        Dim Bank As Integer = FigMaster("banks", "branch", -1)
        FigPut("bankmoves", "bank", Bank, "movedate", D, "qtyin", 1000D, "qtyout", 0D, "coin", 1, "coinrate", 1D, "movecode", 0)
        FigPut("bankmoves", "bank", Bank, "movedate", D, "qtyin", 600D, "qtyout", 0D, "coin", 2, "coinrate", 3D, "movecode", 0)
        FigPut("bankmoves", "bank", Bank, "movedate", D + 1, "qtyin", 0D, "qtyout", 100D, "coin", 1, "coinrate", 1D, "movecode", 0)

        ' The expected balance is 1000 + 600 - 100 = 1500, so the coin 2 amount is counted as
        ' stored and not multiplied by 3, which would give 1800.
        Assert.Equal(1500D, CDec(FigRow(ReportsDB.GetBanksBalancesReport(New OptionalInteger(False, 0)), "serial", Bank)("balance")))
        Dim PerCoin As DataTable = ReportsDB.GetBanksBalances_By_Curruncies_WithExceptionHandling(New OptionalInteger(False, 0), New OptionalInteger(False, 0))
        ' For coin 1 the balance is 1000 - 100 = 900. For coin 2 it is 600 / 3 = 200, so this
        ' report divides by the move's coinrate.
        Assert.Equal(900D, CDec(PerCoin.Select("bank=" & Bank & " and coin=1")(0)("b")))
        Assert.Equal(200D, CDec(PerCoin.Select("bank=" & Bank & " and coin=2")(0)("b")))
    End Sub

    ''' <summary>
    ''' The three cheques come to 1000 in total, and one of them is flagged as rejected.
    ''' </summary>
    <Fact>
    Public Sub Cheques_VoucherTotalsAndAClientsChequesUnderCollectionAndRejected()
        Dim D As Integer = StartFigures()
        Dim Client As Integer = FigMaster("clients", "branch", -1)
        FigClientMove(Client, D, "invoices", 2000D)
        FigClientMove(Client, D, "payments", 1000D)
        Dim Guard As Integer = FigPut("guards", "gtype", CInt(EnumGuardTypes.Rec_guardin), "movecode", CInt(EnumRecGuardsMovesCodes.Clients_Payments_by_checks),
                                   "sidecode", Client, "movedate", D, "code", CoreSession.CoreKey() Mod 100000, "coin", 1, "coinrate", 1D)
        ' Each row lists amount, status and rejected. The cheques that are not rejected add up to
        ' 500 + 300 = 800.
        For Each K As Decimal() In {New Decimal() {500, 0, 0}, New Decimal() {300, 1, 0}, New Decimal() {200, 3, 1}}
            Dim Check As Integer = FigPut("checks", "amount", K(0), "status", CInt(K(1)), "rejected", CInt(K(2)), "checktype", CInt(EnumCheckType.Recievable), "paydate", D + 30, "coin", 1, "coinrate", 1D)
            FigPut("guardchecks", "guard", Guard, "check", Check)
        Next

        ' The listing row for the voucher counts its 3 linked cheques and sums them to 1000.
        Dim Row As DataRow = FigRow(ReportsDB.GetGuards_ListingReport_DataTable(New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter, EnumGuardTypes.Show_All,
                                                                              New DataStructures.ObjCoinFilter, Client, 0, New List(Of EnumGuardTypes), False), "serial", Guard)
        Assert.Equal(3, CInt(Row("qty")))
        Assert.Equal(1000D, CDec(Row("amount")))

        ' The ledger balance is 2000 - 1000 = 1000. The cheques under collection and the rejected
        ' cheque are shown next to it as separate figures.
        Row = FigRow(ReportsDB.GetClientsActualBalances(ClientID:=Client), "serial", Client)
        Assert.Equal(1000D, CDec(Row("balance")))
        Assert.Equal(800D, CDec(Row("undercollection")))
        Assert.Equal(200D, CDec(Row("rejected")))

        ' Under collection in a bank: every currency, unless one is asked for.
        Dim Bank As Integer = FigMaster("banks", "branch", -1)
        For Each Coin As Integer In {1, 2}
            FigPut("checks", "amount", 100D, "status", CInt(EnumCheckStatus.Under_Collection_in_Bank), "rejected", 0, "checktype", CInt(EnumCheckType.Recievable), "bank", Bank, "paydate", D + 30, "coin", Coin, "coinrate", 1D)
        Next
        ' When the Boolean is False, the currency of 1 is not applied and both cheques are
        ' returned. When it is True with currency 2, only one cheque matches.
        Assert.Equal(2, ReportsDB.GetChecksRecUnderCollectionInBankDataTable(Bank, New DataStructures.ObjDateFilter, False, 1, EnumCheckType.Recievable).Rows.Count)
        Assert.Equal(1, ReportsDB.GetChecksRecUnderCollectionInBankDataTable(Bank, New DataStructures.ObjDateFilter, True, 2, EnumCheckType.Recievable).Rows.Count)
    End Sub

    ''' <summary>
    ''' A loan of 1000 is repaid in two steps, so the balance shows whether the report stops at the
    ''' day it was asked for.
    ''' </summary>
    <Fact>
    Public Sub Loans_BalanceOnADay()
        Dim D As Integer = StartFigures()
        Dim Loan As Integer = FigMaster("loans", "branch", -1)
        FigPut("loanmoves", "loancode", Loan, "movedate", D, "loan", 1000D, "payment", 0D)
        FigPut("loanmoves", "loancode", Loan, "movedate", D + 1, "loan", 0D, "payment", 400D)
        FigPut("loanmoves", "loancode", Loan, "movedate", D + 2, "loan", 0D, "payment", 100D)

        ' Up to D + 1 the balance is 1000 - 400 = 600. Without a day the 100 paid on D + 2 also
        ' counts, which gives 500.
        Assert.Equal(600D, CDec(FigRow(ReportsDB.GetLoansBalancesReport(New OptionalInteger(True, D + 1)), "serial", Loan)("balance")))
        Assert.Equal(500D, CDec(FigRow(ReportsDB.GetLoansBalancesReport(New OptionalInteger(False, 0)), "serial", Loan)("balance")))
    End Sub

    ''' <summary>
    ''' Both moves are cash receipts at the point of sale with safe 0. The client move linked to
    ''' each one through safemove brings in its discount.
    ''' </summary>
    <Fact>
    Public Sub POS_CashClosingShortageAndSurplus()
        Dim D As Integer = StartFigures()
        Dim Pos As Integer = FigMaster("pos")
        Dim Client As Integer = FigMaster("clients")
        Dim Lacking As Integer = FigPut("safemoves", "pos", Pos, "safe", 0, "movedate", D, "movecode", CInt(EnumSafeMovesCodes.Clients), "code", 71, "qtyin", 950D, "qtyout", 0D)
        Dim Over As Integer = FigPut("safemoves", "pos", Pos, "safe", 0, "movedate", D, "movecode", CInt(EnumSafeMovesCodes.Clients), "code", 72, "qtyin", 520D, "qtyout", 0D)
        ' A positive discount of 50 against 950 paid comes out as a shortage of 50.
        FigClientMove(Client, D, "safemove", Lacking, "payments", 950D, "discount", 50D)
        ' A negative discount of -20 comes out as a surplus of 20, and the shortage stays at 0.
        FigClientMove(Client, D, "safemove", Over, "payments", 520D, "discount", -20D)

        Dim Closing As DataTable = ReportsDB.GetPOSReviseReport_CashClosingBalance(D, D, Pos)
        ' Setting the RowFilter only changes the count of the default view. FigRow below runs
        ' Select on the table itself, so it repeats the day condition.
        Closing.DefaultView.RowFilter = "movedate=" & D
        Assert.Equal(2, Closing.DefaultView.Count)
        ' The text passed as the column ends in "safemove", so once FigRow adds "=" and the serial
        ' it becomes a condition on two columns.
        Assert.Equal(50D, CDec(FigRow(Closing, "movedate=" & D & " and safemove", Lacking)("shortage")))
        Assert.Equal(0D, CDec(FigRow(Closing, "movedate=" & D & " and safemove", Lacking)("surplus")))
        Assert.Equal(20D, CDec(FigRow(Closing, "movedate=" & D & " and safemove", Over)("surplus")))
        Assert.Equal(950D, CDec(FigRow(Closing, "movedate=" & D & " and safemove", Lacking)("payments")))
    End Sub

    ''' <summary>
    ''' Moves on D + 9 and an expense in a second currency test both the day cut-off and how amounts
    ''' in a foreign currency are held.
    ''' </summary>
    <Fact>
    Public Sub LCs_ExpensesCustomsAndCostTillADay()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = FigMaster("suppliers")
        Dim Contract As Integer = FigPut("ImContracts", "name", "C" & CoreSession.CoreKey(), "supplier", Supplier, "coin", 1, "coinrate", 1D, "movedate", D, "status", 1)
        Dim LC As Integer = FigPut("IMLCs", "name", "LC" & CoreSession.CoreKey(), "imcontract", Contract, "coinrate", 1D, "status", 1)
        FigPut("IMExpMoves", "lc", LC, "movedate", D, "amount", 300D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses))
        FigPut("IMExpMoves", "lc", LC, "movedate", D, "amount", 200D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
        ' A fee of 100 USD at 50, kept in local money.
        FigPut("IMExpMoves", "lc", LC, "movedate", D, "amount", 5000D, "coin", 2, "coinrate", 50D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses))
        ' This customs move lies past every day asked for below, so it must not appear in any
        ' figure.
        FigPut("IMExpMoves", "lc", LC, "movedate", D + 9, "amount", 999D, "coin", 1, "coinrate", 1D, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
        FigDoc(EnumDocTypes.Importing_SupplierPurchaseInvoice, D, Supplier, 0, 5000D, "basedocument", LC)

        ' Expenses up to D + 1 are 300 + 5000 = 5300. Customs are 200, with the 999 on D + 9 left
        ' out. Cost is the 5000 import invoice.
        Dim Row As DataRow = FigRow(ReportsDB.GetLCsBalancesReport_TillDate(D + 1, Supplier, New OptionalInteger(False, 0), 0, LC, EnumStatus.ShowAll), "serial", LC)
        Assert.Equal(5300D, CDec(Row("expenses")))
        Assert.Equal(200D, CDec(Row("customs")))
        Assert.Equal(0D, CDec(Row("salestaxes")))
        Assert.Equal(5000D, CDec(Row("cost")))

        ' The statement: the goods that came in on the LC take its balance down.
        Dim ItemsIn As Integer = FigDoc(EnumDocTypes.Items_In_Doc, D + 1, 0, 0, 450D, "basedocument", LC)
        ' This invoice is in coin 2 at a rate of 50. The last balance drops by only 30, so its
        ' amount is counted as stored.
        FigDoc(EnumDocTypes.ExWork_Invoice, D + 2, 0, 0, 30D, "basedocument", LC, "coin", 2, "coinrate", 50D)
        Dim Statement As DataTable = ReportsDB.GetLCDetailedStatmentReport_DataTable(LC, D + 1, D + 5, New List(Of IMExpMoves_DAO.EnumIMExpMoves_Category))
        ' The balance runs from 5500 at the opening, down 450 for the goods taken in to 5050, then
        ' down 30 to 5020.
        Assert.Equal({5500D, 5050D, 5020D}, Statement.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("balance"))).ToArray)
        ' The text of the goods-in row is built from the document type's name and the document's
        ' own code.
        Assert.Equal(SharedFunctions.GetDocname(EnumDocTypes.Items_In_Doc, True) & " : " & CInt(CoreSession.CoreSql("select code from documents where serial=@s", "@s", ItemsIn)),
                     CStr(Statement.Rows(1)("movetext")))
        ' Filtered on a class of expenses, it holds that class's moves alone.
        Dim Customs As DataTable = ReportsDB.GetLCDetailedStatmentReport_DataTable(LC, D, D + 5, New List(Of IMExpMoves_DAO.EnumIMExpMoves_Category) From {IMExpMoves_DAO.EnumIMExpMoves_Category.Customs})
        ' Only the customs of 200 on D falls within D to D + 5, and the report gives a single row
        ' for it.
        Assert.Equal(200D, CDec(Customs.Rows.Cast(Of DataRow).Single()("balance")))
    End Sub

    ''' <summary>
    ''' The four contracts differ in currency and status, so each filter of the summary report
    ''' leaves out its own share.
    ''' </summary>
    <Fact>
    Public Sub Rentals_ContractsTotalPerSide()
        Dim D As Integer = StartFigures()
        Dim Client As Integer = FigMaster("clients")
        Dim Car As Integer = FigMaster("vehicles")
        ' Each row lists amount, coin and contractstatus. Three are in coin 1 and one is in coin
        ' 2.
        For Each Contract As Object() In {New Object() {300D, 1, 1}, New Object() {200D, 1, 1}, New Object() {70D, 2, 1}, New Object() {40D, 1, 3}}
            FigPut("rentalcontracts", "client", Client, "sidetype", CInt(EnumEntityType.Vehicles), "sidecode", Car, "amount", Contract(0), "coin", Contract(1), "contractstatus", Contract(2), "fromdate", D, "todate", D + 3)
        Next

        ' Asked for coin 1 across every status, the report sums 300 + 200 + 40 = 540, and the 70
        ' in coin 2 is left out.
        Dim All As DataTable = ReportsDB.GetRentalContractsSummaryReport(EnumEntityType.Vehicles, 1, New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter,
                                                                         Client, 0, Shared_RentalContractsCode.EnumRentalContractStatus._ShowAll, 0, 0)
        Assert.Equal(540D, CDec(FigRow(All, "sidecode", Car)("amount")))
        Dim Running As DataTable = ReportsDB.GetRentalContractsSummaryReport(EnumEntityType.Vehicles, 1, New DataStructures.ObjRangeFilter, New DataStructures.ObjRangeFilter,
                                                                             Client, 0, Shared_RentalContractsCode.EnumRentalContractStatus.Running, 0, 0)
        ' With the Running filter only the two contracts with status 1 are summed, 300 + 200 =
        ' 500, and the 40 with status 3 is dropped.
        Assert.Equal(500D, CDec(FigRow(Running, "sidecode", Car)("amount")))
    End Sub

End Class
