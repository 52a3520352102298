Imports MC_Shared
Imports MC_Shared.SystemEnums
Imports Xunit

''' <summary>
''' The costing rules: an item's ledger on FIFO layers (InventoryAccounting over getfifodetails and
''' the FIFO functions) and the per-move average buy price (ZallevexInventoryAccounting_CalculationClass
''' over ViewItemMovesAvgBPriceEvaluation), from the moves a test puts in.
''' </summary>
<Collection("Lang")>
Public Class FiguresCostingTests

    <Fact>
    Public Sub FIFO_IssuesUseTheOldestLayersFirstAndReturnsComeBackAtFIFOCost()
        Dim D As Integer = StartFigures()
        Dim Store As Integer = FigMaster("stores", "branch", -1)
        Dim Goods As Integer = FigItem()
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store, 50D), D, Store, Goods, 5D, 10D)
        ' Entered after the day's purchase, dated the day before it: the older layer.
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D - 1, 0, Store, 24D), D - 1, Store, Goods, 3D, 8D)
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 2, 0, Store, 96D), D + 2, Store, Goods, 8D, 12D)
        FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 3, 0, Store, 140D), D + 3, Store, Goods, -7D, 20D)
        FigMove(FigDoc(EnumDocTypes.Sales_Return, D + 4, 0, Store, 20D), D + 4, Store, Goods, 1D, 20D)

        Dim Closing As New InventoryAccounting.ObjBalanceDetails
        Dim Ledger As DataSet = InventoryAccounting.GetDetailedItemTransactionReportOverSingleStore(Goods, Store, D + 1, D + 9, InventoryAccounting.EnumEvaluationPolicy.Fifo, Closing)
        Assert.NotNull(Ledger)
        Dim Moves As DataTable = Ledger.Tables("moves")
        ' Opening 8 (3 at 8, 5 at 10) at 9.25; in 8 at 12; the issue of 7 as 3 at 8 and 4 at 10, in
        ' date order; the return of 1 at the next layer's 10.
        Assert.Equal({"8|9.25|0|0", "8|12|0|0", "0|0|3|8", "0|0|4|10", "1|10|0|0"},
                     Moves.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("qtyin")).ToString("0.##") & "|" & CDec(r("pricein")).ToString("0.##") & "|" &
                                                                    CDec(r("qtyout")).ToString("0.##") & "|" & CDec(r("priceout")).ToString("0.##")).ToArray)
        Assert.Equal(10D, Closing.Balance)
        Assert.Equal(116D, Closing.Value)
        Assert.Equal(11.6D, Closing.Price)
        Dim Layers As DataTable = Ledger.Tables("stocks")
        Assert.Equal(10D, CDec(Layers.Compute("sum(qty)", "")))
        Assert.Equal(2D, CDec(Layers.Compute("sum(qty)", "price=10")))

        ' A later day opens on the same layers: the return is held at 10, not at its sale price.
        Dim Later As New InventoryAccounting.ObjBalanceDetails
        Ledger = InventoryAccounting.GetDetailedItemTransactionReportOverSingleStore(Goods, Store, D + 5, D + 9, InventoryAccounting.EnumEvaluationPolicy.Fifo, Later)
        Assert.Equal({10D, 116D}, {Later.Balance, Later.Value})
        Assert.Equal(2D, CDec(Ledger.Tables("stocks").Compute("sum(qty)", "price=10")))
        Using Item As New ItemAccount(Goods)
            Assert.Equal(11.6D, Item.FIFOPriceOnDateForQty(D + 4, 10D, Store))
        End Using
    End Sub

    <Fact>
    Public Sub Average_EachMoveCarriesTheRunningAverageBuyPrice()
        Dim D As Integer = StartFigures()
        Dim Store As Integer = FigMaster("stores", "branch", -1)
        Dim Goods As Integer = FigItem()
        Dim Moves As New List(Of Integer) From {
            FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store, 50D), D, Store, Goods, 10D, 5D),
            FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 1, 0, Store, 70D), D + 1, Store, Goods, 10D, 7D),
            FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 2, 0, Store, 100D), D + 2, Store, Goods, -5D, 20D),
            FigMove(FigDoc(EnumDocTypes.Sales_Return, D + 3, 0, Store, 40D), D + 3, Store, Goods, 2D, 20D),
            FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 4, 0, Store, 48D), D + 4, Store, Goods, 3D, 16D),
            FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 5, 0, Store, 80D), D + 5, Store, Goods, -4D, 20D)}
        ' A transfer of 2 to a second store that holds 2 bought at 9; the transfer's line price is not its cost.
        Dim Store2 As Integer = FigMaster("stores", "branch", -1)
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store2, 18D), D, Store2, Goods, 2D, 9D)
        Dim Transfer As Integer = FigDoc(EnumDocTypes.Inner_Transfer, D + 6, Store2, Store, 0D)
        Moves.Add(FigMove(Transfer, D + 6, Store, Goods, -2D, 99D))
        FigMove(Transfer, D + 6, Store2, Goods, 2D, 99D)
        ' A third store whose first move is a transfer in takes it at the move's own price.
        Dim Store3 As Integer = FigMaster("stores", "branch", -1)
        Dim Transfer2 As Integer = FigDoc(EnumDocTypes.Inner_Transfer, D + 7, Store3, Store2, 0D)
        FigMove(Transfer2, D + 7, Store2, Goods, -1D, 9.5D)
        Dim FirstIn As Integer = FigMove(Transfer2, D + 7, Store3, Goods, 1D, 9.5D)

        Dim Calc As New ZallevexInventoryAccounting_CalculationClass(CoreSession.CoreConStr(), "MC", SoftexEngine.Languages.English, 30)
        Dim Remarks As String = ""
        Assert.Equal(7, Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store, Remarks, False))
        Assert.Equal("", Remarks)
        ' Receipts at their own price, the sales, the return and the transfer out at the running average (6, then 7.5 after 3 at 16).
        Assert.Equal({5D, 7D, 6D, 6D, 16D, 7.5D, 7.5D},
                     Moves.Select(Function(m) CDec(CoreSession.CoreSql("select avgbprice from itemmoves where serial=@s", "@s", m))).ToArray)
        Assert.Equal(0, Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store, Remarks, False))
        ' From a day on with no last day: the opening 17, then the moves from that day, each once.
        Assert.Equal({"17|0", "3|0", "0|4", "0|2"}, Calc.GetInventoryReport_SpecificItem_OverSpecificStore_DataTable(Goods, D + 4, Integer.MaxValue, Store).Rows.Cast(Of DataRow).
                                                     Select(Function(r) CDec(r("qtyin")).ToString("0.##") & "|" & CDec(r("qtyout")).ToString("0.##")).ToArray)

        Dim Stock As ZallevexInventoryAccounting_CalculationClass.Obj_ItemStartBalanceQty_WithValue = Calc.GetItemEvalValue_AvgPriceOnDate_OnStore(Goods, Store, D + 5)
        Assert.Equal(16D, Stock.Qty)
        Assert.Equal(120D, Stock.TotalValue)
        Assert.Equal(7.5D, Stock.UnitPrice)
        ' dbo.GetItemAvgBPriceOnDate gives the same: the return comes back at 6 and leaves it there.
        Assert.Equal(6D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 2, Goods, Store))
        Assert.Equal(6D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 3, Goods, Store))
        Assert.Equal(7.5D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 5, Goods, Store))
        ' The second store takes the transfer in at the sender's 7.5: (2 x 9 + 2 x 7.5) / 4.
        Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store2, Remarks, False)
        Assert.Equal(8.25D, Calc.GetItemEvalValue_AvgPriceOnDate_OnStore(Goods, Store2, D + 6).UnitPrice)
        Assert.Equal(8.25D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 6, Goods, Store2))
        Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store3, Remarks, False)
        Assert.Equal(9.5D, CDec(CoreSession.CoreSql("select avgbprice from itemmoves where serial=@s", "@s", FirstIn)))
        Assert.Equal(9.5D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 7, Goods, Store3))

        ' The stock of a store at the average price, item by item (dbo.getavgbprice on each row):
        ' 10 at 5 and 10 at 7 give 20 at 6; 4 at 3 and 4 at 6, less 2 sold, give 6 at 4.5.
        Dim Store4 As Integer = FigMaster("stores", "branch", -1)
        Dim First As Integer = FigItem(), Second As Integer = FigItem()
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store4, 50D), D, Store4, First, 10D, 5D)
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store4, 12D), D, Store4, Second, 4D, 3D)
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 1, 0, Store4, 70D), D + 1, Store4, First, 10D, 7D)
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 1, 0, Store4, 24D), D + 1, Store4, Second, 4D, 6D)
        FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 2, 0, Store4, 20D), D + 2, Store4, Second, -2D, 10D)
        Dim Valued As DataSet = ReportsDB.GetInventoryAccountingReportOnAvgBPrice(D + 3, D + 3, Store4, 0, False, True)
        Assert.NotNull(Valued)
        Assert.Equal({"20|6", "6|4.5"}, {First, Second}.Select(Function(i) CDec(FigRow(Valued.Tables("items"), "serial", i)("startb")).ToString("0.##") & "|" &
                                                                             CDec(FigRow(Valued.Tables("items"), "serial", i)("price")).ToString("0.##")).ToArray)
    End Sub

    <Fact>
    Public Sub Average_ABatchIsPricedOnItsReceiptsWithoutItsSalesReturns()
        Dim D As Integer = StartFigures()
        Dim Store As Integer = FigMaster("stores", "branch", -1)
        Dim Supplier As Integer = FigMaster("suppliers")
        Dim Goods As Integer = FigItem("supplier", Supplier)
        Dim Batch As String = "B" & CoreSession.CoreKey()
        For Each Move As Integer In {FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D, 0, Store, 50D), D, Store, Goods, 10D, 5D),
                                     FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 1, 0, Store, 70D), D + 1, Store, Goods, 10D, 7D),
                                     FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 2, 0, Store, 100D), D + 2, Store, Goods, -5D, 20D),
                                     FigMove(FigDoc(EnumDocTypes.Sales_Return, D + 3, 0, Store, 40D), D + 3, Store, Goods, 2D, 20D)}
            CoreSession.CoreSql("update itemmoves set batchno=@b where serial=@s", "@b", Batch, "@s", Move)
        Next
        ' 10 at 5 and 10 at 7; the return of 2 at its sale price of 20 is no purchase.
        Dim Row As DataRow = FigRow(ReportsDB.GetInventoryBatchesEvalReportOnDate(Store, D + 3, EnumStockPricingPolicy.AVGPrice, 0, 0, 0, 0, Supplier, 0, 0), "batchno", "'" & Batch & "'")
        Assert.Equal(17D, CDec(Row("qty")))
        Assert.Equal(6D, CDec(Row("price")))
        ' Totals by batch over days without moves: its opening stock, also with the out-total hidden;
        ' none in a fourth group the item is not in.
        Row = FigRow(ReportsDB.GetTotalItemTransReport(D + 4, D + 5, Store, 0, 0, Supplier, 0, True, True, ShowQtyOutTotal_:=False), "batchno", "'" & Batch & "'")
        Assert.Equal({17D, 0D}, {CDec(Row("startb")), CDec(Row("qtyin"))})
        Assert.Empty(ReportsDB.GetTotalItemTransReport(D + 4, D + 5, Store, 0, 0, Supplier, 0, True, True, ITemGroup4_:=1).Rows)
    End Sub

    <Fact>
    Public Sub LandedCost_UnitCostIsTheInvoiceAtTheLCRatePlusTheCustomsAndExpensesLaidOnTheItem()
        Dim D As Integer = StartFigures()
        Dim Supplier As Integer = FigMaster("suppliers")
        Dim Contract As Integer = FigPut("ImContracts", "name", "C" & CoreSession.CoreKey(), "supplier", Supplier, "coin", 2, "coinrate", 2D, "movedate", D, "status", 1)
        Dim LC As Integer = FigPut("IMLCs", "name", "LC" & CoreSession.CoreKey(), "imcontract", Contract, "coinrate", 2D, "status", 1)
        Dim Big As Integer = FigItem(), Small As Integer = FigItem()
        Dim Invoice As Integer = FigDoc(EnumDocTypes.Importing_SupplierPurchaseInvoice, D, Supplier, 0, 600D, "basedocument", LC, "hasmovement", 0, "coin", 2, "coinrate", 1D)
        FigPut("docs", "document", Invoice, "itemcode", Big, "qty", 10D, "price", 50D, "packsize", 1D, "packcode", 0)
        FigPut("docs", "document", Invoice, "itemcode", Small, "qty", 5D, "price", 20D, "packsize", 1D, "packcode", 0)
        ' Pieces on two lines that give no pack size.
        Dim Loose As Integer = FigItem()
        FigPut("docs", "document", Invoice, "itemcode", Loose, "qty", 3D, "price", 10D, "packsize", 0D, "packcode", 0)
        FigPut("docs", "document", Invoice, "itemcode", Loose, "qty", 2D, "price", 10D, "packsize", 0D, "packcode", 0)
        Dim Freight As Integer = FigPut("entities", "name", "Freight", "type", CInt(EnumEntityType.Import_Etypes))
        Dim Duty As Integer = FigPut("entities", "name", "Duty", "type", CInt(EnumEntityType.Import_Etypes))
        FigPut("IMExpMoves", "lc", LC, "movedate", D, "amount", 300D, "coin", 1, "coinrate", 1D, "imetype", Freight, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses))
        FigPut("IMExpMoves", "lc", LC, "movedate", D, "amount", 200D, "coin", 1, "coinrate", 1D, "imetype", Duty, "IMExpClassType", CInt(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs))
        For Each Share As Object() In {New Object() {Big, Freight, 0, 200D}, New Object() {Small, Freight, 0, 100D}, New Object() {Big, Duty, 3, 150D}, New Object() {Small, Duty, 3, 50D}}
            FigPut("LCExpDetails", "lc", LC, "itemcode", Share(0), "imetype", Share(1), "imexpcategory", Share(2), "amount", Share(3))
        Next

        Dim Items As DataTable = OfflineStorageModule.GetItemsTbl("", "", False, False)
        Dim Etypes As DataTable = OfflineStorageModule.GetEntitiesTbl(EnumEntityType.Import_Etypes, False)
        Dim Sheet As DataTable = New IMLC_DataProcessor(CoreSession.CoreConStr(), LC, "MC", Items, Nothing, Etypes).FinalPricingSheet
        Assert.NotNull(Sheet)
        ' Big: 10 x 50 at rate 2 = 1000, customs 150, freight 200: 1350, 135 a unit; Small: 200 + 50 + 100 = 350, 70 a unit.
        Assert.Equal(1000D, CDec(FigRow(Sheet, "itemcode", Big)("totalcost")))
        Assert.Equal(150D, CDec(FigRow(Sheet, "itemcode", Big)("totalcustoms")))
        Assert.Equal(1350D, CDec(FigRow(Sheet, "itemcode", Big)("netcost")))
        Assert.Equal(135D, CDec(FigRow(Sheet, "itemcode", Big)("unitcost")))
        Assert.Equal(70D, CDec(FigRow(Sheet, "itemcode", Small)("unitcost")))
        Assert.Equal(5D, CDec(FigRow(Sheet, "itemcode", Loose)("qty")))
    End Sub

End Class
