Imports MC_Shared
Imports Xunit

''' <summary>
''' Items and stores, through ItemAccount, StoreAccount and ItemsRelationsAccount against the SQL
''' Server stand-in: an item bought twice (10 at 2, then 10 at 4) and sold once (15) in a store of
''' the test's own, then the stock, average and FIFO prices, layers and store value those moves
''' give; prices, barcodes, stores and pack relations.
''' </summary>
<Collection("Lang")>
Public Class AccountStockTests

    ''' <summary>The item's moves: days 10 and 11 in on purchase invoices, day 12 out on a sales invoice.</summary>
    Private Shared Sub BoughtTwiceSoldOnce(ByVal Item As Integer, ByVal Store As Integer)
        Move(Item, 10, Store, 10D, 0D, 2D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, Store, 1, 20D))
        Move(Item, 11, Store, 10D, 0D, 4D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 11, Store, 1, 40D))
        Move(Item, 12, Store, 0D, 15D, 5D, NewDocument(SystemEnums.EnumDocTypes.Sales_Invoice, 12, Store, 1, 75D))
    End Sub

    <Fact>
    Public Sub ItemAccount_adds_an_item_posts_moves_and_gives_stock_and_costs()
        Start()
        Dim K As Integer = NewKey(), Store As Integer = NewKey()
        Dim Item As Integer = NewItem(K)
        Assert.True(Item > 0)
        BoughtTwiceSoldOnce(Item, Store)
        Using Acc As New ItemAccount(Item)
            Assert.Equal(20D, Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(True, 11), Store, False).Qty)
            Assert.Equal(5D, Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(True, 12), Store, False).Qty)
            Assert.True(Acc.HasTransactions)
            ' The average of the two buys holds after the sale; FIFO prices what is left (the
            ' second buy), and so do the layers left.
            Assert.Equal(3D, Acc(12, Store))
            Assert.Equal(4D, Acc.FIFOPriceOnDateForQty(12, 5D, Store))
            Assert.Equal(4D, Acc.GetLastBuyPriceonDate(12))
            Dim Layers As DataTable = Acc.GetFifoInventoryDetailsDataTable(Store, 12)
            Assert.Equal(5D, CDec(Layers.Rows.Cast(Of DataRow).Single()("qty")))
            Assert.Equal(4D, CDec(Layers.Rows(0)("price")))
        End Using
    End Sub

    <Fact>
    Public Sub Average_and_FIFO_prices_follow_the_order_of_the_moves()
        Start()
        Dim Store As Integer = NewKey(), Item As Integer = NewItem(NewKey())
        BoughtTwiceSoldOnce(Item, Store)
        ' A buy of 5 at 6 after the sale averages with the 5 left at 3: 4.5. FIFO takes the older
        ' layer first (5 at 4), then the new one (5 at 6); beyond the stock held, the last price.
        Move(Item, 13, Store, 5D, 0D, 6D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 13, Store, 1, 30D))
        Using Acc As New ItemAccount(Item)
            Assert.Equal(4.5D, Acc(13, Store))
            Assert.Equal(3D, Acc(12, Store))
            Assert.Equal(4D, Acc.FIFOPriceOnDateForQty(13, 5D, Store))
            Assert.Equal(5D, Acc.FIFOPriceOnDateForQty(13, 10D, Store))
            Assert.Equal(5.5D, Acc.FIFOPriceOnDateForQty(13, 20D, Store))
            ' All stores together, and no stock in another store.
            Assert.Equal(5D, Acc.FIFOPriceOnDateForQty(13, 10D))
            Assert.Equal(0D, Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(False, 0), Store + 1, False).Qty)
        End Using
        Assert.Equal(4.5D, Amount("select avgbprice from itemmoves where itemcode=@i and movedate=13", P("@i", Item)))
    End Sub

    <Fact>
    Public Sub ItemAccount_keeps_price_offers_and_alternative_codes()
        Start()
        Dim K As Integer = NewKey()
        Dim Item As Integer = NewItem(K)
        Dim Offers As New List(Of ItemAccount.ObjItemPrice) From {
            New ItemAccount.ObjItemPrice With {.price = 9D, .status = SystemEnums.EnumItemPriceStatus.Active, .fromqty = 1D, .toqty = 10D},
            New ItemAccount.ObjItemPrice With {.price = 7D, .status = SystemEnums.EnumItemPriceStatus.NotActive}}
        Assert.True(ItemAccount.UpdateItemPricesDataTable(Item, Offers))
        Assert.True(ItemAccount.UpdateItemPricesDataTable(Item, Offers))
        Assert.Equal(2, ItemAccount.GetItemPricesDataTable(Item).Rows.Count)
        Assert.Equal(9D, CDec(ItemAccount.GetItemPricesDataTable(Item, ItemAccount.EnumItemPricesStatusFilter.ShowActiveOnly).Rows.Cast(Of DataRow).Single()("price")))
        Assert.True(ItemAccount.UpdateItemAlternativeBarcodes(Item, "Item " & K, New List(Of String) From {"A" & K, " B" & K & " "}, New List(Of String)))
        Assert.Equal({"A" & K, "B" & K}, ItemAccount.GetItemAlternativeCodesDataTable(Item).Rows.Cast(Of DataRow).Select(Function(R) CStr(R("code"))).OrderBy(Function(C) C).ToArray)
        Assert.True(ItemAccount.IsItemCodeStringExists_NoExceptionHandling("B" & K))
        ' A new item may take neither another item's code nor one of its alternative codes.
        Dim Again As ItemAccount.AddNewItemResult = ItemAccount.AddNewItem("Other " & K, "", "B" & K, 0, 0, 0, 0, 0, 0D, 0D, 0D, 0D, 0D, 0D, False, 0D, 0D, 0D,
                                                                           SystemEnums.EnumStatus.Active, "", 0D, "", False, False, SystemEnums.ItemType.StandardItem, 0, 0, 0, False, 0)
        Assert.Equal(ItemAccount.AddNewItemResult.EnumResult.Code_AlreadyExists, Again.AddStatus)
        Assert.Equal(0, CInt(Scalar("select count(*) from items where name=@n", P("@n", "Other " & K))))
    End Sub

    <Fact>
    Public Sub StoreAccount_keeps_a_store_and_values_its_stock_on_the_pricing_policy()
        Start()
        Dim K As Integer = NewKey(), Store As Integer = 0
        Using Acc As New StoreAccount
            Assert.Equal(StoreAccount.Result.Success, Acc.AddEditRecord(Store, "Store " & K, 1, "street", "", 0, True, True, False, False, False, False, False, False, K, 1, 999))
            Assert.True(Store > 0)
            Dim Basic As StoreAccount.ObjStoreBasicData = Acc.GetStoreBasicDataObj(Store)
            Assert.Equal("street", Basic.address)
            Assert.True(Basic.allowsales)
            Assert.False(Basic.allowconsume)
            Assert.Equal(StoreAccount.Result.SavedBefore, Acc.AddEditRecord(0, "Store " & K, 1, "", "", 0, False, False, False, False, False, False, False, False, 0, 0, 0))
        End Using
        BoughtTwiceSoldOnce(NewItem(K), Store)
        ' The 5 left: at the average price 3, at their FIFO price 4.
        Start("d_stock_policy", "avg")
        Assert.Equal(15D, StoreAccount.GetStoresInventoryEvaluationOnDate(12, New List(Of Integer) From {Store}))
        Start("d_stock_policy", "fifo")
        Assert.Equal(20D, StoreAccount.GetStoresInventoryEvaluationOnDate(12, New List(Of Integer) From {Store}))
    End Sub

    <Fact>
    Public Sub With_item_relations_the_stock_adds_the_fathers_packs_to_the_items_own()
        Start("K" & CInt(SoftexSetupKeys.EnumSoftexKeyValue.ItemsRelations_Functionality), "1")
        Dim Store As Integer = InsertRow("stores", "Name", "Store " & NewKey(), "Branch", 0)
        Dim Pack As Integer = NewItem(NewKey()), Part As Integer = NewItem(NewKey())
        Assert.True(ItemsRelationsAccount.AddNew(Pack, Part, 4D).Success)
        ' 3 packs of 4 and 2 parts: 14 parts.
        Move(Pack, 10, Store, 3D, 0D, 8D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, Store, 1, 24D))
        Dim PartMove As Integer = Move(Part, 10, Store, 2D, 0D, 2D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, Store, 1, 4D))
        Using Acc As New ItemAccount(Part)
            Assert.Equal(14D, Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(True, 10), Store, False).Qty)
            ' A batch number that starts with a letter filters too: only the 2 parts of batch L7.
            Scalar("update itemmoves set batchno='L7' where serial=@serial", P("@serial", PartMove))
            Assert.Equal(2D, Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(True, 10), Store, False, "L7").Qty)
        End Using
    End Sub

    <Fact>
    Public Sub ItemsRelationsAccount_keeps_one_relation_per_pack_and_breaks_packs_for_negative_parts()
        Start()
        Dim Pack As Integer = NewKey(), Part As Integer = NewKey()
        Assert.True(ItemsRelationsAccount.AddNew(Pack, Part + 1, 6D).Success)
        Assert.True(ItemsRelationsAccount.AddNew(Pack, Part, 4D).Success)
        Assert.Equal(Part, CInt(Scalar("select son from itemsrelations where father=@f", P("@f", Pack))))
        ' Part -5 and 3 packs of 4: two packs are broken, leaving 1 pack and 3 parts.
        Dim Stock As New DataTable
        Stock.Columns.Add("itemcode", GetType(Integer))
        Stock.Columns.Add("qty", GetType(Decimal))
        Stock.Rows.Add(Part, -5D)
        Stock.Rows.Add(Pack, 3D)
        Dim Items As New DataTable
        Items.Columns.Add("serial", GetType(Integer))
        Items.Columns.Add("itemtype", GetType(Integer))
        Items.Rows.Add(Part, SystemEnums.ItemType.StandardItem)
        Items.Rows.Add(Pack, SystemEnums.ItemType.Large_Pack_Item)
        Dim Relations As New DataTable
        Relations.Columns.Add("father", GetType(Integer))
        Relations.Columns.Add("son", GetType(Integer))
        Relations.Columns.Add("qty", GetType(Decimal))
        Relations.Rows.Add(Pack, Part, 4D)
        ItemsRelationsAccount.ProcessInventoryRelations(Stock, Items, Relations, "itemcode", "qty")
        Assert.Equal(3D, CDec(Stock.Rows(0)("qty")))
        Assert.Equal(1D, CDec(Stock.Rows(1)("qty")))
    End Sub

End Class
