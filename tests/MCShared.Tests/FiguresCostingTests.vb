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
        FigMove(FigDoc(EnumDocTypes.Purchase_Invoice, D + 2, 0, Store, 96D), D + 2, Store, Goods, 8D, 12D)
        FigMove(FigDoc(EnumDocTypes.Sales_Invoice, D + 3, 0, Store, 140D), D + 3, Store, Goods, -7D, 20D)
        FigMove(FigDoc(EnumDocTypes.Sales_Return, D + 4, 0, Store, 20D), D + 4, Store, Goods, 1D, 20D)

        Dim Closing As New InventoryAccounting.ObjBalanceDetails
        Dim Ledger As DataSet = InventoryAccounting.GetDetailedItemTransactionReportOverSingleStore(Goods, Store, D + 1, D + 9, InventoryAccounting.EnumEvaluationPolicy.Fifo, Closing)
        Assert.NotNull(Ledger)
        Dim Moves As DataTable = Ledger.Tables("moves")
        ' Opening 5 at 10; in 8 at 12; the issue of 7 as 5 at 10 and 2 at 12; the return of 1 at 12.
        Assert.Equal({"5|10|0|0", "8|12|0|0", "0|0|5|10", "0|0|2|12", "1|12|0|0"},
                     Moves.Rows.Cast(Of DataRow).Select(Function(r) CDec(r("qtyin")).ToString("0.##") & "|" & CDec(r("pricein")).ToString("0.##") & "|" &
                                                                    CDec(r("qtyout")).ToString("0.##") & "|" & CDec(r("priceout")).ToString("0.##")).ToArray)
        Assert.Equal(7D, Closing.Balance)
        Assert.Equal(84D, Closing.Value)
        Assert.Equal(12D, Closing.Price)
        Dim Layers As DataTable = Ledger.Tables("stocks")
        Assert.Equal(7D, CDec(Layers.Compute("sum(qty)", "")))
        Assert.Equal(0, Layers.Select("price<>12").Length)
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

        Dim Calc As New ZallevexInventoryAccounting_CalculationClass(CoreSession.CoreConStr(), "MC", SoftexEngine.Languages.English, 30)
        Dim Remarks As String = ""
        Assert.Equal(6, Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store, Remarks, False))
        Assert.Equal("", Remarks)
        ' Receipts at their own price, the sale and the return at the running average (6, then 7.5 after 3 at 16).
        Assert.Equal({5D, 7D, 6D, 6D, 16D, 7.5D},
                     Moves.Select(Function(m) CDec(CoreSession.CoreSql("select avgbprice from itemmoves where serial=@s", "@s", m))).ToArray)
        Assert.Equal(0, Calc.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(Goods, Store, Remarks, False))

        Dim Stock As ZallevexInventoryAccounting_CalculationClass.Obj_ItemStartBalanceQty_WithValue = Calc.GetItemEvalValue_AvgPriceOnDate_OnStore(Goods, Store, D + 5)
        Assert.Equal(16D, Stock.Qty)
        Assert.Equal(120D, Stock.TotalValue)
        Assert.Equal(7.5D, Stock.UnitPrice)
        Assert.Equal(6D, ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(D + 2, Goods, Store))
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
    End Sub

End Class
