' Builds inventory movement reports for items and stores, valuing stock either by FIFO layers or
' by an average price, on top of report data fetched from ReportsDB. The detailed single-store
' report is the core path. It loads the item's starting balance and moves, writes an opening row,
' then for FIFO runs BuildFIFOInventoryEntries, which replays each move against a table of price
' layers and appends rows to the shared report layout. The per-store and all-items totals call the
' detailed report repeatedly and sum its columns. The stores summary calls the FIFO routine
' directly per item. The running balance, price and value are carried between these steps through
' ByRef arguments.
Imports SoftexEngine.OptionalParameters
Imports MC_Shared.SharedFunctions


Public Class InventoryAccounting
#Region "Objects,enums,consts (Private and Public)"
    ''' <summary>
    ''' Carries a closing balance back to a caller: GetDetailedItemTransactionReportOverSingleStore
    ''' fills it with the final running balance, price and value.
    ''' </summary>
    Public Class ObjBalanceDetails
        Public Balance As Decimal = 0
        Public Price As Decimal
        Public Value As Decimal = 0
    End Class

    Public Enum EnumEvaluationPolicy
        ''' <summary>
        ''' Avg is 0, so it is the value an uninitialized policy holds.
        ''' </summary>
        Avg = 0
        Fifo
    End Enum
#End Region

#Region "Table Builders"
    ''' <summary>
    ''' Every report in this class uses this column layout, and several of them add rows
    ''' positionally with Rows.Add, so the column order here fixes which value lands in which
    ''' column.
    ''' </summary>
    Public Shared Function BuildStandardInventoryAccountingRPT() As DataTable
        Dim t As New DataTable("d")
        With t.Columns
            .Add("movedatestr", GetType(DateTime))
            .Add("name", GetType(String))
            ' The zero defaults let positional Rows.Add calls supply only the first eleven values,
            ' leaving the start balance columns at 0.
            .Add("qtyin", GetType(Decimal)).DefaultValue = 0
            .Add("pricein", GetType(Decimal)).DefaultValue = 0
            .Add("valuein", GetType(Decimal)).DefaultValue = 0
            .Add("qtyout", GetType(Decimal)).DefaultValue = 0
            .Add("priceout", GetType(Decimal)).DefaultValue = 0
            .Add("valueout", GetType(Decimal)).DefaultValue = 0
            .Add("balance", GetType(Decimal)).DefaultValue = 0
            .Add("balanceprice", GetType(Decimal)).DefaultValue = 0
            .Add("balancevalue", GetType(Decimal)).DefaultValue = 0
            .Add("startbalance", GetType(Decimal)).DefaultValue = 0
            .Add("startbalanceprice", GetType(Decimal)).DefaultValue = 0
            .Add("startbalancevalue", GetType(Decimal)).DefaultValue = 0
            ' Expression column computed by the DataTable itself from the four quantity columns,
            ' so it never needs to be set.
            .Add("total", GetType(Decimal), "qtyin+qtyout+balance+startbalance")
        End With
        Return t
    End Function


    ''' <summary>
    ''' Each row is one FIFO price layer: a quantity still in stock at one price.
    ''' </summary>
    Public Shared Function BuildFIFOStocksDataTable() As DataTable
        Dim t As New DataTable("d")
        With t.Columns
            ' The auto-increment serial, starting at 1, records the order in which layers were
            ' added, and sorting on it puts the oldest layer first.
            With .Add("serial", GetType(Integer))
                .AutoIncrement = True
                .AutoIncrementSeed = 1
            End With
            .Add("price", GetType(Decimal))
            .Add("qty", GetType(Decimal))
        End With
        Return t

    End Function


#End Region

#Region "Inventory Value FIFO Calculation"
    ''' <summary>
    ''' Replays one item's moves in FIFO order and appends one report row per incoming move and one
    ''' per layer touched by an outgoing move. LastBalance, LastPrice and LastValue come in as the
    ''' opening figures and go out as the closing ones, which callers read after the call. Example:
    ''' layers 10 at 5 and 4 at 6 give balance 14 and value 74. An outgoing 12 first takes all 10 at
    ''' 5, leaving balance 4, value 24 and price 6. It then takes 2 at 6, leaving balance 2 and
    ''' value 12, with 2 still in the second layer.
    ''' </summary>
    Public Shared Sub BuildFIFOInventoryEntries(ByRef ItemCode As Integer, _
                                                ByRef SourceMovesTbl As DataTable, ByRef TargetReportTable As DataTable, _
                                                ByRef LastBalance As Decimal, ByRef LastPrice As Decimal, ByRef LastValue As Decimal, _
                                                ByVal StoreCode As Integer, ByVal FromDate As Integer, ByVal ToDate As Integer, _
                                                Optional ByRef FinalStocks As DataTable = Nothing)
        'filter moves 
        SourceMovesTbl.DefaultView.RowFilter = "itemcode=" & ItemCode

        ' Layers live only in this local table, so each call starts with an empty FIFO queue.
        Dim FifoAvgCalculator As DataTable = BuildFIFOStocksDataTable()

        ' Earlier layers are loaded only when there is a positive opening balance, taken as of the
        ' day before FromDate. They are added in serial order, so they get lower serials than any
        ' move in the range and are consumed first.
        If LastBalance > 0 Then
            Dim LastFifoDetails As DataTable = ReportsDB.GetItemFifoDetailsOnDate(ItemCode, StoreCode, FromDate - 1)
            If LastFifoDetails.Rows.Count > 0 Then
                LastFifoDetails.DefaultView.Sort = "serial"
                For Each drView As DataRowView In LastFifoDetails.DefaultView
                    Dim drNew = FifoAvgCalculator.NewRow
                    With drNew
                        .Item("price") = drView.Item("price")
                        .Item("qty") = drView.Item("qty")
                    End With
                    FifoAvgCalculator.Rows.Add(drNew)
                Next
            End If
            LastFifoDetails = Nothing
        End If

        'apply fifo and calculate to target
        For Each drView As DataRowView In SourceMovesTbl.DefaultView
            ''handling prices here
            If drView.Item("qtyin") <> drView.Item("qtyout") Then
                ' For the listed return document types, the price column of the source move is
                ' overwritten before use. The value comes from ItemAccount.FIFOPriceOnDateForQty
                ' for the move date, incoming quantity and store.
                Select Case drView.Item("doctype")
                    Case SystemEnums.EnumDocTypes.Sales_Return, _
                        SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store, _
                        SystemEnums.EnumDocTypes.Purchase_Return

                        Using filteritem As New ItemAccount(drView.Item("itemcode"))
                            drView.Item("price") = filteritem.FIFOPriceOnDateForQty(drView.Item("movedate"), drView.Item("qtyin"), StoreCode)
                        End Using
                End Select

                Dim drNew As DataRow
                ' A move with a nonzero incoming quantity is always treated as incoming, even if
                ' it also has an outgoing quantity.
                If drView.Item("qtyin") <> 0 Then
                    'new
                    drNew = FifoAvgCalculator.NewRow
                    With drNew
                        .Item("price") = drView.Item("price")
                        .Item("qty") = drView.Item("qtyin")
                    End With
                    FifoAvgCalculator.Rows.Add(drNew)


                    LastBalance += drView.Item("qtyin")
                    LastValue += drView.Item("qtyin") * drView.Item("price")
                    ' The zero check prevents a division by zero when the running balance returns
                    ' to zero, and the price is then reported as 0.
                    If LastBalance = 0 Then
                        LastPrice = 0
                    Else
                        LastPrice = LastValue / LastBalance
                    End If

                    TargetReportTable.Rows.Add( _
                            SoftexEngine.Softex_Library_Variables_and_Routines.getdate(drView.Item("movedate")) _
                            , String.Concat(GetDocname(drView.Item("doctype"), True), ":") & drView.Item("code") _
                            , drView.Item("qtyin") _
                            , drView.Item("price") _
                            , drView.Item("qtyin") * drView.Item("price") _
                            , 0 _
                            , 0 _
                            , 0 _
                            , LastBalance _
                            , LastPrice _
                            , LastValue _
                            )
                ElseIf drView.Item("qtyout") <> 0 Then
                    'out
                    Dim RemainingQty As Decimal = drView.Item("qtyout")
                    ' Each pass consumes from the oldest nonempty layer until the outgoing
                    ' quantity is covered. One report row is written per layer touched, so one
                    ' move can produce several rows.
                    Do While RemainingQty > 0
                        ' Sort and filter are reapplied on every pass because the previous pass
                        ' may have emptied the front layer; the filter qty>0 skips exhausted
                        ' layers.
                        FifoAvgCalculator.DefaultView.Sort = "serial"
                        FifoAvgCalculator.DefaultView.RowFilter = "qty>0"
                        If FifoAvgCalculator.DefaultView.Count > 0 Then
                            Dim drFIFq As DataRowView = FifoAvgCalculator.DefaultView.Item(0)
                            ' The comparison is strict, so a layer holding exactly the remaining
                            ' quantity goes through the branch below that consumes the whole layer
                            ' and leaves both at zero.
                            If drFIFq.Item("qty") > RemainingQty Then
                                'partial
                                LastBalance -= RemainingQty
                                LastValue -= RemainingQty * drFIFq.Item("price")
                                If LastBalance = 0 Then
                                    LastPrice = 0
                                Else
                                    LastPrice = LastValue / LastBalance
                                End If

                                TargetReportTable.Rows.Add( _
                                    SoftexEngine.Softex_Library_Variables_and_Routines.getdate(drView.Item("movedate")) _
                                    , String.Concat(GetDocname(drView.Item("doctype"), True), ":") & drView.Item("code") & IIf(drView.Item("sidecode") = -1, " [حركة إعادة تقييم]", "") _
                                    , 0 _
                                    , 0 _
                                    , 0 _
                                    , RemainingQty _
                                    , drFIFq.Item("price") _
                                    , RemainingQty * drFIFq.Item("price") _
                                    , LastBalance _
                                    , LastPrice _
                                    , LastValue _
                                    )

                                ' The quantity is reduced in place through the row view, so the
                                ' layer keeps its serial and its place in the queue.
                                drFIFq.Item("qty") -= RemainingQty
                                RemainingQty = 0
                            Else
                                'remove This Resiudual Line as all of its Qty is consumed
                                LastBalance -= drFIFq.Item("Qty")
                                LastValue -= drFIFq.Item("Qty") * drFIFq.Item("price")
                                If LastBalance = 0 Then
                                    LastPrice = 0
                                Else
                                    LastPrice = LastValue / LastBalance
                                End If

                                TargetReportTable.Rows.Add( _
                                    SoftexEngine.Softex_Library_Variables_and_Routines.getdate(drView.Item("movedate")) _
                                    , String.Concat(GetDocname(drView.Item("doctype"), True), ":") & drView.Item("code") & IIf(drView.Item("sidecode") = -1, " [حركة إعادة تقييم]", "") _
                                    , 0 _
                                    , 0 _
                                    , 0 _
                                    , drFIFq.Item("qty") _
                                    , drFIFq.Item("price") _
                                    , drFIFq.Item("Qty") * drFIFq.Item("price") _
                                    , LastBalance _
                                    , LastPrice _
                                    , LastValue _
                                    )

                                ' RemainingQty is reduced before the layer is zeroed on the next
                                ' line, because it reads the layer's current quantity.
                                RemainingQty -= drFIFq.Item("qty")
                                drFIFq.Item("qty") = 0
                            End If

                        Else
                            ' When no layer with stock is left, the remaining quantity is taken
                            ' out at the current running price rather than a layer price.
                            LastBalance -= RemainingQty
                            LastValue -= RemainingQty * LastPrice
                            TargetReportTable.Rows.Add( _
                                SoftexEngine.Softex_Library_Variables_and_Routines.getdate(drView.Item("movedate")) _
                                , String.Concat(GetDocname(drView.Item("doctype"), True), ":") & drView.Item("code") & IIf(drView.Item("sidecode") = -1, " [حركة إعادة تقييم]", "") _
                                , 0 _
                                , 0 _
                                , 0 _
                                , RemainingQty _
                                , LastPrice _
                                , RemainingQty * LastPrice _
                                , LastBalance _
                                , LastPrice _
                                , LastValue _
                                )
                            RemainingQty = 0
                        End If
                    Loop
                End If
            End If
        Next

        ' Remaining layers are returned only when the caller passes a table. That table is
        ' replaced by a new one holding just the layers with quantity above zero.
        If Not IsNothing(FinalStocks) Then
            FifoAvgCalculator.DefaultView.RowFilter = "qty>0"
            FinalStocks = FifoAvgCalculator.DefaultView.ToTable
        End If

    End Sub
#End Region
#Region "Inventory Reports"
    ''' <summary>
    ''' Returns a DataSet with a "moves" table in the standard layout, an "items" copy of the
    ''' fetched item data, and, under FIFO only, a "stocks" table of the remaining layers. When
    ''' _LastBalanceDetails is passed, it receives the closing balance, price and value. Any
    ''' exception is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetDetailedItemTransactionReportOverSingleStore(ByVal _ItemCode As Integer, ByVal _Store As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _PricingPolicy As EnumEvaluationPolicy, Optional ByRef _LastBalanceDetails As ObjBalanceDetails = Nothing) As DataSet
        Try
            Dim Final As New DataSet("D")
            Dim rawds As DataSet = Nothing
            Select Case _PricingPolicy
                Case EnumEvaluationPolicy.Fifo
                    ' Both fetches use the same argument order (from, to, store, item), so later
                    ' code reads the same "items" and "moves" tables whichever policy is chosen.
                    rawds = ReportsDB.GetInventoryAccountingReportOnFIFOPrice(_FromDate, _ToDate, _Store, _ItemCode, True, True)
                Case EnumEvaluationPolicy.Avg
                    rawds = ReportsDB.GetInventoryAccountingReportOnAvgBPrice(_FromDate, _ToDate, _Store, _ItemCode, True, True)
            End Select

            Dim ResultMovesTable As DataTable = BuildStandardInventoryAccountingRPT()

            Dim LastBalance As Decimal = 0
            Dim LastPrice As Decimal = 0
            Dim LastValue As Decimal = 0
            If rawds.Tables("items").Rows.Count > 0 Then
                ' The first items row supplies the opening quantity and price; the opening value
                ' is derived as their product.
                LastBalance = rawds.Tables("items").Rows(0).Item("startb")
                LastPrice = rawds.Tables("items").Rows(0).Item("price")
                LastValue = LastBalance * LastPrice

                ' The opening balance is written as an incoming row. For that reason,
                ' Get_Total_Single_Item_TransactionReport_Over_Stores later subtracts the start
                ' balance from the summed qtyin.
                If LastBalance <> 0 Then
                    ResultMovesTable.Rows.Add( _
                    Nothing, _
                    MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance, _
                    LastBalance, _
                    LastPrice, _
                    LastBalance * LastPrice, _
                    0, _
                    0, _
                    0, _
                    LastBalance, _
                    LastPrice, _
                    LastBalance * LastPrice)
                End If

            End If

            Select Case _PricingPolicy
                Case EnumEvaluationPolicy.Fifo
                    ' The table only needs to be non-Nothing so that BuildFIFOInventoryEntries
                    ' fills it; that call replaces it, so the name is set again afterwards.
                    Dim FIFOStocksTbl As New DataTable("stocks")

                    BuildFIFOInventoryEntries(_ItemCode, rawds.Tables("moves"), _
                                              ResultMovesTable, LastBalance, LastPrice, LastValue, _Store, _FromDate, _ToDate, _
                                              FIFOStocksTbl)
                    FIFOStocksTbl.TableName = "stocks"
                    Final.Tables.Add(FIFOStocksTbl)
                ' Under Avg no move rows are added, so the moves table holds at most the opening
                ' row and the closing figures equal the opening ones.
                Case EnumEvaluationPolicy.Avg

            End Select


            If Not IsNothing(_LastBalanceDetails) Then
                With _LastBalanceDetails
                    .Balance = LastBalance
                    .Price = LastPrice
                    .Value = LastValue
                End With
            End If

            ResultMovesTable.TableName = "moves"
            Final.Tables.Add(ResultMovesTable)

            If Not IsNothing(rawds.Tables("items")) Then
                ' The items table is copied because a DataTable cannot belong to two DataSets at
                ' once.
                Dim itemsTable As DataTable = rawds.Tables("items").Copy
                itemsTable.TableName = "items"
                Final.Tables.Add(itemsTable)
            End If

            ' AcceptChanges marks every added row as unchanged, so consumers see no pending
            ' changes.
            Final.AcceptChanges()
            Return Final
        Catch ex As Exception

            SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @InventoryAccounting.GetDetailedItemTransactionReport")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds one summary row per active store (or only _storeCode when it is nonzero) for one
    ''' item. Each row holds start, in, out and closing figures taken from the detailed single-store
    ''' report.
    ''' </summary>
    Public Shared Function Get_Total_Single_Item_TransactionReport_Over_Stores(ByVal _ItemCode As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _PricingPolicy As EnumEvaluationPolicy, Optional ByVal _Stores As DataTable = Nothing, Optional ByVal _storeCode As Integer = 0) As DataTable

        Try
            Dim ResultMovesTable As DataTable = BuildStandardInventoryAccountingRPT()
            Dim StoresTable As DataTable = IIf(IsNothing(_Stores), OfflineStorageModule.GetStoresTbl(False), _Stores)


            Using stView As New DataView(StoresTable)
                ' The boolean concatenates as "True", giving a filter such as status=True and
                ' serial=3.
                stView.RowFilter = "status=" & True & IIf(_storeCode = 0, "", " and serial=" & _storeCode)
                For Each drView As DataRowView In stView
                    Dim drinv As DataRow = ResultMovesTable.NewRow
                    drinv.Item("name") = drView.Item("name")
                    ' A fresh object is passed for each store so the detailed report writes that
                    ' store's closing figures into it.
                    Dim _lastBalDetails As New InventoryAccounting.ObjBalanceDetails
                    Dim InventoryReport As DataSet = GetDetailedItemTransactionReportOverSingleStore(_ItemCode, drView.Item("serial"), _FromDate, _ToDate, _PricingPolicy, _lastBalDetails)

                    Dim LastBalanceMonitor As Decimal = 0
                    Dim LastPriceMonitor As Decimal = 0
                    Dim LastValueMonitor As Decimal = 0
                    If InventoryReport.Tables("items").Rows.Count > 0 Then
                        LastBalanceMonitor = InventoryReport.Tables("items").Rows(0).Item("startb")
                        LastPriceMonitor = InventoryReport.Tables("items").Rows(0).Item("price")
                        LastValueMonitor = LastBalanceMonitor * LastPriceMonitor
                    End If

                    drinv.Item("startbalance") = LastBalanceMonitor
                    drinv.Item("startbalancevalue") = LastValueMonitor

                    If InventoryReport.Tables("moves").Rows.Count > 0 Then
                        ' The detailed moves table includes the opening balance as an incoming
                        ' row. Subtracting it leaves only the movements within the range: an
                        ' opening 10 plus a purchase of 5 sums to 15, and 15 - 10 gives qtyin 5.
                        drinv.Item("qtyin") = (InventoryReport.Tables("moves").Compute("sum(qtyin)", "")) - (LastBalanceMonitor)
                        drinv.Item("valuein") = (InventoryReport.Tables("moves").Compute("sum(valuein)", "")) - (LastValueMonitor)

                        drinv.Item("qtyout") = InventoryReport.Tables("moves").Compute("sum(qtyout)", "")
                        drinv.Item("valueout") = InventoryReport.Tables("moves").Compute("sum(valueout)", "")
                    End If
                    InventoryReport = Nothing

                    ' Closing figures come from the balance object rather than from the moves
                    ' table, so they are set even when there are no move rows.
                    With _lastBalDetails
                        drinv.Item("balance") = .Balance
                        drinv.Item("balanceprice") = .Price
                        drinv.Item("balancevalue") = .Value
                    End With

                    ResultMovesTable.Rows.Add(drinv)

                Next
                ResultMovesTable.AcceptChanges()

            End Using
            Return ResultMovesTable

        Catch ex As Exception
            SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @InventoryAccounting.GetTotalItemTransactionReportOverAllStores")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Flattens the per-store totals of every active item, optionally limited to one main group and
    ''' one store, into one table sorted by item name. Each row carries its store in an added
    ''' storename column.
    ''' </summary>
    Public Shared Function Get_Total_All_Items_TransactionReport_Over_All_Stores(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _PricingPolicy As EnumEvaluationPolicy, Optional ByVal _Items As DataTable = Nothing, Optional ByVal _SelectedStore As Integer = 0, Optional ByVal _MainGroup As Integer = 0) As DataTable
        Try
            Dim ResultMovesTable As DataTable = BuildStandardInventoryAccountingRPT
            ' The stores table is fetched once here and passed to every per-item call.
            Dim ItemsTable As DataTable = IIf(IsNothing(_Items), OfflineStorageModule.GetItemsTbl("", "", False, False), _Items)
            Dim StoresTable As DataTable = OfflineStorageModule.GetStoresTbl(False)

            ItemsTable.DefaultView.RowFilter = "status=" & True & IIf(_MainGroup = 0, "", " and maingroup=" & _MainGroup)
            ItemsTable.DefaultView.Sort = "name"

            ' The column is added after building the standard layout, so positional Rows.Add calls
            ' elsewhere are unaffected. ImportRow leaves it empty until it is filled below.
            ResultMovesTable.Columns.Add("storename", GetType(String))

            For Each drView As DataRowView In ItemsTable.DefaultView
                Using ItemRawData As DataTable = Get_Total_Single_Item_TransactionReport_Over_Stores(drView.Item("serial"), _FromDate, _ToDate, _PricingPolicy, StoresTable, _SelectedStore)
                    For Each drow As DataRow In ItemRawData.Rows
                        ' Only store rows with some stock, either opening or received in the
                        ' range, are kept.
                        If (drow.Item("qtyin") + drow.Item("startbalance")) > 0 Then
                            ResultMovesTable.ImportRow(drow)

                            ' ImportRow appends, so the last row is the one just imported. Its
                            ' store name moves to storename, and name becomes the item code and
                            ' item name on two lines.
                            With ResultMovesTable.Rows(ResultMovesTable.Rows.Count - 1)
                                .Item("storename") = .Item("name")
                                .Item("name") = drView.Item("code") & Environment.NewLine & drView.Item("name")
                            End With

                        End If
                    Next
                End Using
            Next

            ResultMovesTable.AcceptChanges()
            Return ResultMovesTable

        Catch ex As Exception
            SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @InventoryAccounting.GetTotalAllItemsTransactionReportOverAllStores")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Produces one row per store holding total values only: summed in, out, start and closing
    ''' values over every item in the fetched items table. Only the FIFO policy is computed here;
    ''' Avg throws, so it is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetStoresValuesSummaryReport(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _PricingPolicy As EnumEvaluationPolicy, ByVal SelectedStore As SoftexEngine.OptionalParameters.OptionalInteger, Optional ByVal _Stores As DataTable = Nothing) As DataTable
        Try
            Dim ResultMovesTable As DataTable = BuildStandardInventoryAccountingRPT()
            Dim StoresTable As DataTable = IIf(IsNothing(_Stores), OfflineStorageModule.GetStoresTbl(False), _Stores)

            ' With a selected store, its row is used whatever its status; otherwise every active
            ' store is included.
            If SelectedStore.Enabled = True Then
                StoresTable.DefaultView.RowFilter = "serial=" & SelectedStore.Value
            Else
                StoresTable.DefaultView.RowFilter = "status=" & True
            End If

            For Each drView As DataRowView In StoresTable.DefaultView
                'get balances for store
                Using ItemReport As DataTable = BuildStandardInventoryAccountingRPT
                    Dim ItemsInventoryReport As DataSet = Nothing
                    Select Case _PricingPolicy
                        Case EnumEvaluationPolicy.Avg
                            ' Item code 0 is passed, and the loop below takes each row of the
                            ' returned items table as one item to value.
                            ItemsInventoryReport = ReportsDB.GetInventoryAccountingReportOnAvgBPrice(_FromDate, _ToDate, drView.Item("serial"), 0, True, True)
                        Case EnumEvaluationPolicy.Fifo
                            ItemsInventoryReport = ReportsDB.GetInventoryAccountingReportOnFIFOPrice(_FromDate, _ToDate, drView.Item("serial"), 0, True, True)
                    End Select

                    For Each ubdRow As DataRow In ItemsInventoryReport.Tables("items").Rows
                        Dim newRow As DataRow
                        newRow = ItemReport.NewRow
                        Using ItemMovesTable As DataTable = BuildStandardInventoryAccountingRPT
                            'updating startbalance start price and start balance value and filling items moves in a buffer table
                            Dim StartQty As Decimal = 0
                            Dim StartPrice As Decimal = 0
                            Dim StartValue As Decimal = 0

                            ' The start values are passed ByRef below and overwritten with the
                            ' closing figures, so they are stored into the start columns first.
                            StartQty = ubdRow.Item("startb")
                            StartPrice = ubdRow.Item("price")
                            StartValue = StartQty * StartPrice

                            newRow.Item("startbalance") = StartQty
                            newRow.Item("startbalancevalue") = StartValue
                            Select Case _PricingPolicy
                                Case EnumEvaluationPolicy.Avg
                                    Throw New Exception("Avg Is Supported Via New Code Bridge, This Function is Not Used for Avg Calculation Anymore")
                                Case EnumEvaluationPolicy.Fifo
                                    ' The same moves table serves every item in this store;
                                    ' BuildFIFOInventoryEntries refilters its view to the current
                                    ' item on each call.
                                    BuildFIFOInventoryEntries(ubdRow.Item("serial"), ItemsInventoryReport.Tables("moves"), ItemMovesTable, StartQty, StartPrice, StartValue, _
                                                              drView.Item("serial"), _FromDate, _ToDate)
                            End Select

                            ' Sums are taken only when rows exist, because Compute on an empty
                            ' table returns DBNull, which these Decimal columns would reject.
                            If ItemMovesTable.Rows.Count > 0 Then
                                newRow.Item("qtyin") = ItemMovesTable.Compute("sum(qtyin)", "")
                                newRow.Item("valuein") = ItemMovesTable.Compute("sum(valuein)", "")
                                newRow.Item("qtyout") = ItemMovesTable.Compute("sum(qtyout)", "")
                                newRow.Item("valueout") = ItemMovesTable.Compute("sum(valueout)", "")
                            End If
                            ' After the FIFO call these variables hold the item's closing balance,
                            ' price and value.
                            newRow.Item("balance") = StartQty
                            newRow.Item("balanceprice") = StartPrice
                            newRow.Item("balancevalue") = StartValue
                            ItemReport.Rows.Add(newRow)
                        End Using
                    Next
                    If ItemReport.Rows.Count > 0 Then
                        'time to collect totals 
                        'now move to report table
                        Dim NewRowStoreTotal As DataRow = ResultMovesTable.NewRow

                        ' Only value columns are totaled. Quantities of different items are not
                        ' added, so the quantity columns keep their default of 0.
                        With NewRowStoreTotal
                            .Item("name") = drView.Item("name")
                            .Item("valuein") = ItemReport.Compute("sum(valuein)", "")
                            .Item("valueout") = ItemReport.Compute("sum(valueout)", "")
                            .Item("balancevalue") = ItemReport.Compute("sum(balancevalue)", "")
                            .Item("startbalancevalue") = ItemReport.Compute("sum(startbalancevalue)", "")
                        End With

                        ResultMovesTable.Rows.Add(NewRowStoreTotal)
                    End If
                End Using
            Next
            ResultMovesTable.AcceptChanges()
            Return ResultMovesTable

        Catch ex As Exception
            SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @InventoryAccounting.GetStoresValuesSummaryReport")
            Return Nothing
        End Try
    End Function
#End Region

End Class
