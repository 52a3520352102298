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

End Class
