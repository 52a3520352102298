' Reads stock, cost, price and master data for inventory items from SQL Server, and holds shared
' helpers that write item moves, document lines, items, alternative barcodes and price offers. An
' instance is bound to one item serial and a connection string at construction. Each of its
' properties opens its own connection, runs one query, stored procedure or scalar function, and
' closes it, and most of them log a failure and return 0, False or Nothing. Shared helpers ending
' in InTrans run on a caller's connection and transaction and let exceptions rise, so the caller
' decides whether to commit. The other helpers open their own connection, and some begin and
' commit their own transaction. Stock balance goes through the inventory report and item-relation
' processing when the item-relations setup key exists, and otherwise through a direct sum over
' itemmoves.
Imports System.Drawing
Imports SoftexEngine
''' <summary>
''' Implements IDisposable so callers can wrap an instance in Using, but no connection is held
''' between calls: every member that touches the database creates and disposes its own connection,
''' or uses one the caller passed in.
''' </summary>
Public Class ItemAccount : Implements IDisposable
    Private Serial As Integer = 0
    ''' <summary>
    ''' Read once in the constructor. The members that use it keep that value for the instance's
    ''' life, while members that call DB.ExposeDbCnString or GetConStr fetch a connection string
    ''' again on each call.
    ''' </summary>
    Private ConnStr As String = ""
    ''' <summary>
    ''' Only set by Dispose; nothing else reads it.
    ''' </summary>
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Any integer is accepted, including 0 or a serial with no items row. Bad serials show up
    ''' later as zero results, False or Nothing, not as an error here.
    ''' </summary>
    Public Sub New(ByVal ItemAccount_ As Integer)
        Serial = ItemAccount_
        ConnStr = DB.ExposeDbCnString(1234)
    End Sub
    ''' <summary>
    ''' Runs the GetRelatedItemCodes command for this serial and returns the first column of each
    ''' row as an integer. No rows give an empty list, but any failure, including a DBNull in that
    ''' column, is logged and gives Nothing. GetBalanceInStockOnDate passes the result straight on
    ''' to the inventory report.
    ''' </summary>
    ReadOnly Property GetListOfRelatedItemsCodes() As List(Of Integer)
        Get
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try
                    Dim MyList As New List(Of Integer)
                    Using CMD = DB.GetCommand("GetRelatedItemCodes", False, False, False, False)
                        CMD.Parameters.AddWithValue("@serial", Serial)
                        CN.Open()
                        Using DA As New SqlClient.SqlDataAdapter(CMD)
                            Using dt As New DataTable("d")
                                DA.Fill(dt)
                                For Each Row As DataRow In dt.Rows
                                    ' CInt on a DBNull throws, which sends control to the Catch
                                    ' and discards the codes already read.
                                    MyList.Add(CInt(Row.Item(0)))
                                Next
                            End Using
                        End Using
                        CN.Close()
                        Return MyList
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ItemAccount.GetListOfRelatedItemsCodes")
                    Return Nothing
                End Try
            End Using

        End Get
    End Property

    ''' <summary>
    ''' Default makes this the item's parameterized indexer, so item(onDate, store) reads the
    ''' average buy price. There is no Try here, so anything the report call throws reaches the
    ''' caller. Document_ defaults to 0 and is passed through unchanged.
    ''' </summary>
    Default ReadOnly Property AVGBuyPriceOnDate(ByVal OnDate As Integer, ByVal Store As Integer, Optional ByVal Document_ As Integer = 0) As Decimal
        Get
            Return ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(OnDate, Serial, Store, Document_)
        End Get
    End Property
    ''' <summary>
    ''' Asks the scalar function dbo.GetFIFOPriceForQty for the FIFO cost of Qty units up to OnDate.
    ''' A Store of 0 is sent as SQL null instead of a store number, which leaves the store choice to
    ''' the function.
    ''' </summary>
    ReadOnly Property FIFOPriceOnDateForQty(ByVal OnDate As Integer, ByVal Qty As Decimal, Optional ByVal Store As Integer = 0) As Decimal
        Get
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try
                    ' The store goes into the SQL text, not a parameter. For example, Store=3
                    ' gives "select dbo.GetFIFOPriceForQty(@serial,@datex,3,@qty)" and Store=0
                    ' gives "...,@datex,null,@qty)". The other values are bound as parameters.
                    Using CMD As New SqlClient.SqlCommand("select dbo.GetFIFOPriceForQty(@serial,@datex," & IIf(Store = 0, "null", Store.ToString) & ",@qty)", CN)
                        With CMD.Parameters
                            .AddWithValue("@serial", Serial)
                            .AddWithValue("@datex", OnDate)
                            .AddWithValue("@qty", Qty)
                        End With
                        CN.Open()
                        ' CDec throws on a DBNull result, so a null from the function ends in the
                        ' Catch and returns 0. The caller cannot tell a zero price from no price
                        ' or from a failure.
                        Dim Res As Decimal = CDec(CMD.ExecuteScalar)
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return 0
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Works like FIFOPriceOnDateForQty but for a specific document, and the store is always sent
    ''' as a parameter, even when it is 0. Qty here is an Integer, so fractional quantities cannot
    ''' be passed.
    ''' </summary>
    ReadOnly Property FIFOPriceOnDateforSpecificQtyOnSpecificDocument(ByVal _OnDate As Integer, ByVal _Store As Integer, ByVal _Qty As Integer, ByVal _Document As Integer) As Decimal
        Get
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try
                    Using CMD As New SqlClient.SqlCommand("select dbo.GetFIFOPriceForQtyForDoc(@serial,@datex,@store,@qty,@document)", CN)
                        ' The parameters are added in a different order from the placeholders in
                        ' the SQL. That does not matter because SqlClient binds parameters by
                        ' name, not by position.
                        With CMD.Parameters
                            .AddWithValue("@serial", Serial)
                            .AddWithValue("@datex", _OnDate)
                            .AddWithValue("@store", _Store)
                            .AddWithValue("@document", _Document)
                            .AddWithValue("@qty", _Qty)
                        End With
                        CN.Open()
                        Dim Res As Decimal = CDec(CMD.ExecuteScalar)
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @@ MC_shared.ItemAccount.FIFOPriceOnDateforSpecificQtyOnSpecificDocument")
                    Return 0
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Returns dbo.getlastbprice for this item as of OnDate. Like the other scalar lookups, a null
    ''' result or any error gives 0.
    ''' </summary>
    ReadOnly Property GetLastBuyPriceonDate(ByVal OnDate As Integer) As Decimal
        Get
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try
                    Using CMD As New SqlClient.SqlCommand("select dbo.getlastbprice(@serial,@datex)", CN)
                        With CMD.Parameters
                            .AddWithValue("@serial", Serial)
                            .AddWithValue("@datex", OnDate)
                        End With
                        CN.Open()
                        Dim Res As Decimal = CDec(CMD.ExecuteScalar)
                        CN.Close()
                        Return Res
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return 0
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Returns the quantity on hand for this item up to an optional date, in one store or, with
    ''' _Store 0, across stores. It takes one of two paths depending on the ItemsRelations setup
    ''' key. The optional cache tables are used only on the relations path; a caller looping over
    ''' many items can load them once and pass them in.
    ''' </summary>
    ReadOnly Property GetBalanceInStockOnDate(ByVal _MoveDate As OptionalParameters.OptionalInteger, ByVal _Store As Integer, ByVal AllowDualQty As Boolean, Optional ByVal BatchNo As String = "", Optional ByVal _ITemsRelationsCache As DataTable = Nothing, Optional ByVal _ItemsCache As DataTable = Nothing) As ObjStockBalance
        Get
            Dim ItemBalanceResult As New ObjStockBalance
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try

                    ' When item relations are enabled, the balance comes from the full inventory
                    ' report after relation processing, and the method returns before the direct
                    ' query below ever runs.
                    If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.ItemsRelations_Functionality) Then
                        'Get Item Qty And Qty of related items *************************************************

                        'First , Get the Inventory for this Item + Children of this Item
                        Dim _MoveDate_UpperBound As Integer = IIf(_MoveDate.Enabled = True, _MoveDate.Value, Int32.MaxValue)
                        ' Fixed arguments for the report. Only the date bound, store,
                        ' related-codes list and batch number change from call to call.
                        Dim _ItemsIDs As Integer = 0
                        Dim _CategoriesIDs As Integer = 0
                        Dim _StoresLst As Integer = 0
                        Dim _MainGroupsLst As Integer = 0
                        Dim _SubGroupsLst As Integer = 0
                        Dim _minQty As Decimal = Decimal.MinValue
                        Dim _maxQty As Decimal = Decimal.MaxValue
                        Dim _CostCoin As Integer = 0
                        Dim _ShowAllColumns As Integer = 0
                        Dim Lst_showzerositems As Boolean = False
                        ' Can be Nothing if the lookup failed, and it is passed to the report as
                        ' it is.
                        Dim _GetRelatedItemsCodesLst As List(Of Integer) = Me.GetListOfRelatedItemsCodes
                        Dim UpdateCacheStatusAfterAdd As Boolean = True
                        Dim _GetInventoryOnlyFutureMoves As Boolean = False
                        Dim _Breakdown_DoNot_Aggregate_Branches_ As Boolean = False
                        ' Any non-blank batch number filters the report, as in the direct query
                        ' below, including one starting with a letter.
                        Dim filterbybatchno As Integer = IIf(BatchNo.Trim.Length > 0, 1, 0)
                        Dim InventoryDetailsDataTable As DataTable = ReportsDB.GetInventoryReport( _
                        _MoveDate_UpperBound, _Store, _ItemsIDs, _CategoriesIDs, _StoresLst, _MainGroupsLst, _SubGroupsLst, _minQty, _
                        _maxQty, _CostCoin, _ShowAllColumns, Lst_showzerositems, _GetRelatedItemsCodesLst, UpdateCacheStatusAfterAdd, _
                        _GetInventoryOnlyFutureMoves, _Breakdown_DoNot_Aggregate_Branches_, _
                        IIf(filterbybatchno = 1, BatchNo, ""), True, False)
                        ' Loaded here only when the caller did not supply it. Each uncached call
                        ' therefore reads the whole items and relations tables.
                        If IsNothing(_ItemsCache) Then _ItemsCache = GetItemsTbl("", "", False, False)
                        If IsNothing(_ITemsRelationsCache) Then _ITemsRelationsCache = GetItemsRelationsTBL()
                        ' Runs relation processing over the report table, keyed on the itemcode
                        ' and qty columns. The loop below reads that same table afterwards.
                        ItemsRelationsAccount.ProcessInventoryRelations(InventoryDetailsDataTable, _ItemsCache, _ITemsRelationsCache, "itemcode", "qty", False, "")

                        ' Rows for this serial add their qty and qty2 directly. A row whose
                        ' itemcode equals the value GetItemRelationFather returns for this serial
                        ' instead adds its quantities multiplied by the pack size looked up for
                        ' that row's code. For example, a pack size of 12 and a row qty of 2 add
                        ' 24. Rows matching neither are ignored.
                        For Each Row As DataRow In InventoryDetailsDataTable.Rows
                            If Row.Item("itemcode") = Serial Then
                                With ItemBalanceResult
                                    .Qty += Row.Item("qty")
                                    .Qty2 += Row.Item("qty2")
                                End With
                            ElseIf Row.Item("itemcode") = ItemsRelationsAccount.GetItemRelationFather(Serial, _ITemsRelationsCache) Then
                                'is not stored , Get related child item pack size and then it's qty*packsize of this item's Qty and add it to current father item balance qty
                                Dim _relationPackSize As Integer = ItemsRelationsAccount.GetItemRelationPackSize(Row.Item("itemcode"), _ITemsRelationsCache)
                                With ItemBalanceResult
                                    ' The pack size is held in an Integer, so qty and qty2 are
                                    ' multiplied by whatever whole number that conversion yields.
                                    .Qty += Row.Item("qty") * _relationPackSize
                                    .Qty2 += Row.Item("qty2") * _relationPackSize
                                End With
                            End If
                        Next

                        ' On this path qty2 is always summed, whatever AllowDualQty says.
                        Return ItemBalanceResult
                    End If

                    ' Direct path: sums qtyin minus qtyout over itemmoves. ISNULL is applied
                    ' inside and outside SUM, so an item with no moves gives 0, not NULL. The qty2
                    ' column is selected only when AllowDualQty is set. An enabled date goes into
                    ' the text as a number (value 500 gives " and movedate <=500"). Store and
                    ' batch filters are added only for a store above 0 and a non-blank batch.
                    Using CMD As New SqlClient.SqlCommand("select isnull(sum(isnull(qtyin,0)-isnull(qtyout,0)),0) as qty" & IIf(AllowDualQty, ",isnull(sum(isnull(qty2in,0)-isnull(qty2out,0)),0) as qty2", "") & " from itemmoves where itemcode=@itemcode" & IIf(_MoveDate.Enabled, " and movedate <=" & _MoveDate.Value, "") & IIf(BatchNo.Trim.Length > 0, " and batchno=@batchno", "") & IIf(_Store > 0, " and store=@storecode", ""), CN)
                        With CMD.Parameters
                            .AddWithValue("@itemcode", Me.Serial)
                            If BatchNo.Trim.Length > 0 Then Cmd.Parameters.AddWithValue("@batchno", BatchNo)
                            If _Store > 0 Then .AddWithValue("@storecode", _Store)
                        End With
                        CN.Open()
                        Dim dr As SqlClient.SqlDataReader = CMD.ExecuteReader
                        ' An aggregate without GROUP BY returns exactly one row, so Read succeeds
                        ' whenever the query runs. The Else branch only sets the defaults again.
                        If dr.Read Then
                            ItemBalanceResult.Qty = dr.Item("qty")
                            ' Without dual quantities Qty2 keeps its default of 0, because the
                            ' qty2 column was never selected.
                            If AllowDualQty Then ItemBalanceResult.Qty2 = dr.Item("qty2")
                        Else
                            ItemBalanceResult.Qty = 0
                            ItemBalanceResult.Qty2 = 0
                        End If
                        dr.Close()
                        CN.Close()
                        Return ItemBalanceResult
                    End Using

                Catch ex As Exception
                    LogError(ex.ToString + " :: Source: itemaccount.BalanceInStockOnDate")
                    ' Failure returns Nothing, not an empty balance, so callers must check for
                    ' Nothing before reading Qty.
                    Return Nothing
                End Try
            End Using
        End Get
    End Property
   
    ''' <summary>
    ''' Net balance of one batch number, optionally limited by date, store and lists of stores, main
    ''' groups and subgroups. It joins items so the group filters can be applied. A Nothing list
    ''' leaves out that filter.
    ''' </summary>
    ReadOnly Property GetBatchBalanceInStockOnDate(ByVal BatchNo As String, ByVal MoveDate As OptionalParameters.OptionalInteger, ByVal Store As Integer, ByVal AllowDualQty As Boolean, Optional ByVal ItemCode As Integer = 0, Optional ByVal StoresList As List(Of Integer) = Nothing, Optional ByVal MainGroupsList As List(Of Integer) = Nothing, Optional ByVal SubGroupsList As List(Of Integer) = Nothing) As ObjStockBalance
        Get
            Dim ItemBalanceResult As ObjStockBalance
            Dim sqlfiler As String = ""
            ' Each non-null list becomes an IN clause whose text comes from
            ' GetListOfIntegersForSQL, appended after the fixed filters in the SQL below.
            If Not IsNothing(StoresList) Then sqlfiler &= " and im.store in (" & GetListOfIntegersForSQL(StoresList) & ")"
            If Not IsNothing(MainGroupsList) Then sqlfiler &= " and i.maingroup in (" & GetListOfIntegersForSQL(MainGroupsList) & ")"
            If Not IsNothing(SubGroupsList) Then sqlfiler &= " and i.subgroup in (" & GetListOfIntegersForSQL(SubGroupsList) & ")"

            ItemBalanceResult = New ObjStockBalance
            Using CN As New SqlClient.SqlConnection(ConnStr)
                Try
                    Using CMD As New SqlClient.SqlCommand("select isnull(sum(isnull(im.qtyin,0)-isnull(im.qtyout,0)),0) as qty" & IIf(AllowDualQty, ",isnull(sum(isnull(im.qty2in,0)-isnull(im.qty2out,0)),0) as qty2", "") & " from itemmoves im inner join items i on i.serial=im.itemcode where im.batchno=@batchno" & IIf(MoveDate.Enabled, " and im.movedate <=" & MoveDate.Value, "") & IIf(ItemCode > 0, " and im.itemcode=@itemcode", "") & IIf(Store > 0, " and im.store=@storecode", "") & sqlfiler, CN)
                        With CMD.Parameters
                            .AddWithValue("@batchno", BatchNo)
                            ' The ItemCode argument only switches the item filter on; the value
                            ' bound to @itemcode is this instance's serial.
                            If ItemCode > 0 Then .AddWithValue("@itemcode", Me.Serial)
                            If Store > 0 Then .AddWithValue("@storecode", Store)
                        End With
                        CN.Open()
                        Dim dr As SqlClient.SqlDataReader = CMD.ExecuteReader
                        If dr.Read Then
                            ItemBalanceResult.Qty = dr.Item("qty")
                            If AllowDualQty Then ItemBalanceResult.Qty2 = dr.Item("qty2")
                        Else
                            ItemBalanceResult.Qty = 0
                            ItemBalanceResult.Qty2 = 0
                        End If
                        dr.Close()
                        CN.Close()
                        Return ItemBalanceResult
                    End Using

                Catch ex As Exception
                    LogError(ex.ToString + " :: @ itemaccount.GetBatchBalanceInStockOnDate")
                    Return Nothing
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Reads the most recent move of this item on a document of the given type, ordered by movedate
    ''' descending. When several moves share the latest date, TOP 1 picks one of them with no
    ''' further ordering.
    ''' </summary>
    ReadOnly Property GetItemLastMoveDetails(ByVal DocType As SystemEnums.EnumDocTypes) As ObjLastMoveDetails
        Get
            Dim Ret As New ObjLastMoveDetails
            ' Unlike the members above, it fetches the connection string again instead of using
            ' ConnStr.
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                Try
                    Using cmd As New SqlClient.SqlCommand("select top 1 i.price,i.discount,i.discountprecentage,i.movedate,i.document,i.salestaxes from itemmoves i inner join documents d on d.serial=i.document where i.itemcode=@itemcode and d.doctype=@doctype order by i.movedate desc", CN)
                        With cmd.Parameters
                            .AddWithValue("@doctype", DocType)
                            .AddWithValue("@itemcode", Me.Serial)
                        End With
                        CN.Open()
                        Dim Dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                        ' No matching move leaves Ret with HasData False and zeroed fields. A
                        ' DBNull in any of these columns throws and is handled by the Catch below.
                        If Dr.Read Then
                            With Ret
                                .Discount = Dr("discount")
                                .DiscountPrecentage = Dr("discountprecentage")
                                .Document = Dr("document")
                                .MoveDate = Dr("movedate")
                                ' The stored price is taken as net of discount, so adding the
                                ' discount gives back the list price. For example, price 90 and
                                ' discount 10 give PriceBeforeDiscount 100.
                                .PriceBeforeDiscount = Dr("price") + Dr("discount")
                                .SalesTaxes = Dr("salestaxes")
                                .HasData = True
                            End With
                        End If
                        Dr.Close()
                        CN.Close()
                        Return Ret
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                    ' On failure the caller still gets an object, flagged HasData False, so it
                    ' never has to check for Nothing.
                    Ret.HasData = False
                    Return Ret
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Without a cache it queries items.hasbatchno for this serial. With a cache it reads the same
    ''' column through GetDataBySerial. Only a value equal to 1 counts as True.
    ''' </summary>
    ReadOnly Property HasBatchNo(Optional ByVal _ItemsCache As DataTable = Nothing) As Boolean
        Get
            If IsNothing(_ItemsCache) Then
                Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                    Try
                        Using CMD As New SqlClient.SqlCommand("select hasbatchno from items where serial=@serial", CN)
                            With CMD.Parameters
                                .AddWithValue("@serial", Me.Serial)
                            End With
                            CN.Open()
                            Dim Result As Boolean
                            ' The comparison is done at run time. A missing item makes
                            ' ExecuteScalar return Nothing, which compares as 0 and gives False.
                            If CMD.ExecuteScalar = 1 Then
                                Result = True
                            Else
                                Result = False
                            End If
                            CN.Close()
                            Return Result
                        End Using
                    Catch ex As Exception
                        LogError(ex.ToString + " :: @MC_shared.itemaccount.HasBatchNo)")
                        Return False
                    End Try
                End Using
            End If
            ' This block is reached only when a cache was passed, because the branch above returns
            ' on every path.
            Try
                If GetDataBySerial(Serial, _ItemsCache, "hasbatchno") = 1 Then
                    Return True
                End If
                Return False
            Catch ex As Exception
                LogError(ex.ToString + " :: @MC_shared.itemaccount.HasBatchNo)")
                Return False
            End Try
        End Get
    End Property
    ''' <summary>
    ''' True when the item has at least one itemmoves row. Errors are logged and also give False, so
    ''' a failed check looks the same as an item with no moves.
    ''' </summary>
    ReadOnly Property HasTransactions() As Boolean
        Get
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                Try
                    Using CMD As New SqlClient.SqlCommand("Select count(*) from itemmoves where itemcode=@itemcode", CN)
                        With CMD.Parameters
                            .AddWithValue("@itemcode", Me.Serial)
                        End With
                        CN.Open()
                        If CMD.ExecuteScalar = 0 Then
                            CN.Close()
                            Return False
                        Else
                            CN.Close()
                            Return True
                        End If
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ Itemaccount.HasTransactions")
                    Return False
                End Try
            End Using
        End Get
    End Property
    ''' <summary>
    ''' Reads and writes items.itemtype for this serial. A failed read is logged and gives
    ''' StandardItem, but a failed write is logged and rethrown as a SoftexException, so updates
    ''' cannot fail silently.
    ''' </summary>
    Property ItemType() As SystemEnums.ItemType
        Get
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                Try
                    Using CMD As New SqlClient.SqlCommand("Select itemtype from items where serial=@serial", CN)
                        With CMD.Parameters
                            .AddWithValue("@serial", Me.Serial)
                        End With
                        CN.Open()
                        ' The integer from the database is returned as the enum without a range
                        ' check, so any stored value passes through.
                        Dim Result As Integer = CInt(CMD.ExecuteScalar)
                        CN.Close()
                        Return Result
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ itemaccount.ItemType.Get")
                    Return SystemEnums.ItemType.StandardItem
                End Try
            End Using
        End Get
        Set(ByVal value As SystemEnums.ItemType)
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                Try
                    Using CMD As New SqlClient.SqlCommand("update items set itemtype=@itemtype where serial=@serial", CN)
                        With CMD.Parameters
                            .AddWithValue("@serial", Me.Serial)
                            .AddWithValue("@itemtype", value)
                        End With
                        CN.Open()
                        ' An unknown serial updates no rows and raises no error.
                        CMD.ExecuteScalar()
                        CN.Close()
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ itemaccount.ItemType.set")
                    Throw New SoftexException("Internal Exception by business Logic, Unable to update to Database")
                End Try
            End Using
        End Set
    End Property
    ''' <summary>
    ''' Weight of this item. ISNULL turns a null weight into 0, and a missing item gives Nothing,
    ''' which CDec also converts to 0.
    ''' </summary>
    ReadOnly Property Weight() As Decimal
        Get
            Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
                Try
                    Using CMd As New SqlClient.SqlCommand("Select isnull(weight,0) from items where serial=@serial", CN)
                        With CMd.Parameters
                            .AddWithValue("@serial", Me.Serial)
                        End With
                        CN.Open()
                        Dim Temp As Decimal = CDec(CMd.ExecuteScalar)
                        CN.Close()
                        Return Temp
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString + " :: @ itemaccount.Weight.Get")
                    Return 0
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Counts items other than _SerialToNeglect that carry the same part number. Pass the serial of
    ''' the item being edited so its own row is not counted, or 0 to count all items. A connection
    ''' that arrives open is left open for the caller; one that arrives closed is opened here and
    ''' disposed in Finally. Query errors are not caught.
    ''' </summary>
    Shared Function CountOtherItemsWithPartno(ByVal _Partno As String, ByVal _SerialToNeglect As Integer, ByRef CN As SqlClient.SqlConnection) As Integer
        Dim _OpenConnection As Boolean = True
        If CN.State = ConnectionState.Open Then
            _OpenConnection = False
        Else
            CN.Open()
        End If
        Try
            ' For example, editing item 7 with _SerialToNeglect=7 gives "... where partno=@partno
            ' and serial<>@itemcode".
            Using CMD As New SqlClient.SqlCommand("select count(*) from items where partno=@partno" & IIf(_SerialToNeglect > 0, " and serial<>@itemcode", ""), CN)
                With CMD.Parameters
                    .AddWithValue("@partno", _Partno)
                    If _SerialToNeglect > 0 Then .AddWithValue("@itemcode", _SerialToNeglect)
                End With
                Return CInt(CMD.ExecuteScalar)
            End Using
        Finally
            If _OpenConnection Then CN.Dispose()
        End Try
    End Function

    ''' <summary>
    ''' Inserts one item move through the additemmove procedure inside the caller's transaction and
    ''' returns the new row's code. There is no Try, so any error goes to the caller, who owns the
    ''' transaction and must roll it back.
    ''' </summary>
    Shared Function AddItemMoveInTrans( _
        ByVal ItemCode As Integer, _
        ByVal MoveDate As Integer, _
        ByVal Store As Integer, _
        ByVal Qtyin As Decimal, _
        ByVal Qtyout As Decimal, _
        ByVal Price As Decimal, _
        ByVal Document As Integer, _
        ByVal PosDoc As Integer, _
        ByVal MoveCode As Integer, _
        ByVal SalesTaxesPrecentage As Decimal, _
        ByVal MoveText As String, _
        ByVal AddValue As Decimal, _
        ByVal BatchNo As String, _
        ByVal Discount As Decimal, _
        ByVal DiscountPrecentage As Decimal, _
        ByVal Remarks_ As String, _
        ByVal Qty2in_ As Decimal, _
        ByVal Qty2out_ As Decimal, _
        ByVal CN_ As SqlClient.SqlConnection, ByVal DBTrans_ As SqlClient.SqlTransaction, _
        ByVal RelatedItem_ As Integer, _
        ByVal PackSize_ As Decimal, ByVal PackCode_ As Integer, ByVal Worker_ As Integer, ByVal rentalcontract_ As Integer, _
        ByVal LinkedTransType_ As Integer, ByVal LinkedTransID_ As Integer, ByVal C1_ As Integer, ByVal C2_ As Integer, ByVal OptionalValue1_ As String, ByVal OptionalValue2_ As String, ByVal OptionalValue3_ As String) As Integer

        ' These guards run before any database work, so a rejected call leaves the transaction
        ' untouched.
        If ItemCode = 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddItemMoveInTrans , ItemCode Passed from Referring Code = 0 , ItemCode cannot be Equal Zero")
        If Document = 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddItemMoveInTrans , Document Passed from Referring Code = 0 , Document cannot be Equal Zero")
        ' Zero and negative pack sizes are both rejected, even though the message mentions only
        ' zero.
        If PackSize_ <= 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddItemMoveInTrans , PackSize Passed from Referring Code = 0 , PackSize cannot be Equal Zero")

        ' @newcode is not added in this method, so it has to come from the command GetCommand
        ' builds; reading a parameter the collection lacks throws after the insert has already
        ' run.
        Using CMD As SqlClient.SqlCommand = DB.GetCommand("additemmove", CN_, DBTrans_, True, True, True, True)
            With CMD.Parameters
                .AddWithValue("@itemcode", ItemCode)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@store", Store)
                .AddWithValue("@qtyin", Qtyin)
                .AddWithValue("@qtyout", Qtyout)
                .AddWithValue("@price", Price)
                .AddWithValue("@document", Document)
                .AddWithValue("@posdoc", PosDoc)
                .AddWithValue("@movecode", MoveCode)
                .AddWithValue("@salestaxes", SalesTaxesPrecentage)
                .AddWithValue("@movetext", MoveText)
                .AddWithValue("@addvalue", AddValue)
                .AddWithValue("@batchno", BatchNo)
                .AddWithValue("@discount", Discount)
                .AddWithValue("@discountprecentage", DiscountPrecentage)
                .AddWithValue("@remarks", Remarks_)
                .AddWithValue("@qty2in", Qty2in_)
                .AddWithValue("@qty2out", Qty2out_)
                .AddWithValue("@relateditem", RelatedItem_)
                .AddWithValue("@packsize", PackSize_)
                .AddWithValue("@packcode", PackCode_)
                .AddWithValue("@worker", Worker_)
                .AddWithValue("@rentalcontract", rentalcontract_)
                .AddWithValue("@linkedtranstype", LinkedTransType_)
                .AddWithValue("@LinkedTransid", LinkedTransID_)
                .AddWithValue("@c1", C1_)
                .AddWithValue("@c2", C2_)
                .AddWithValue("@optionalValue1", OptionalValue1_)
                .AddWithValue("@optionalValue2", OptionalValue2_)
                .AddWithValue("@optionalValue3", OptionalValue3_)
            End With
            CMD.ExecuteNonQuery()
            Return CInt(CMD.Parameters("@newcode").Value)
        End Using
    End Function

    Shared Function AddITemDocInTrans( _
        ByVal ItemCode As Integer, _
        ByVal Qty As Decimal, _
        ByVal Qty2 As Decimal, _
        ByVal Price As Decimal, _
        ByVal Document As Integer, _
        ByVal SalesTaxes As Decimal, _
        ByVal BatchNo As String, _
        ByVal Discount As Decimal, _
        ByVal DiscountPrecentage As Decimal, _
        ByVal Remarks As String, _
        ByVal CN As SqlClient.SqlConnection, _
        ByVal DBTrans As SqlClient.SqlTransaction, _
        ByVal _packSize As Decimal, ByVal _PackCode As Integer, _
        ByVal _Worker As Integer, ByVal _C1 As Integer, ByVal _C2 As Integer, ByVal OptionalValue1_ As String, ByVal OptionalValue2_ As String, ByVal OptionalValue3_ As String) As Integer

        If ItemCode = 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddITemDocInTrans , ItemCode Passed from Referring Code = 0 , ItemCode cannot be Equal Zero")
        If Document = 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddItemMoveInTrans , Document Passed from Referring Code = 0 , Document cannot be Equal Zero")
        If _packSize <= 0 Then Throw New Exception("Logical Error at MC_Shared.ItemAccount.AddITemDocInTrans , PackSize Passed from Referring Code = 0 , PackSize cannot be Equal Zero")

        ' Same GetCommand setup as the move insert, so @newcode is expected from it here too.
        Using CMD As SqlClient.SqlCommand = DB.GetCommand("adddoc", CN, DBTrans, True, True, True, True)
            With CMD.Parameters
                .AddWithValue("@itemcode", ItemCode)
                .AddWithValue("@qty", Qty)
                .AddWithValue("@qty2", Qty2)
                .AddWithValue("@price", Price)
                .AddWithValue("@document", Document)
                .AddWithValue("@salestaxes", SalesTaxes)
                .AddWithValue("@batchno", BatchNo)
                .AddWithValue("@discount", Discount)
                .AddWithValue("@discountprecentage", DiscountPrecentage)
                .AddWithValue("@remarks", Remarks)
                .AddWithValue("@packsize", _packSize)
                .AddWithValue("@packcode", _PackCode)
                .AddWithValue("@worker", _Worker)
                .AddWithValue("@c1", _C1)
                .AddWithValue("@c2", _C2)
                .AddWithValue("@optionalValue1", OptionalValue1_)
                .AddWithValue("@optionalValue2", OptionalValue2_)
                .AddWithValue("@optionalValue3", OptionalValue3_)
            End With
            CMD.ExecuteNonQuery()
            Return CInt(CMD.Parameters("@newcode").Value)
        End Using
    End Function
    ''' <summary>
    ''' Sets items.sellprice for one item on its own connection. It returns True whenever the
    ''' statement runs, even if no row matched, and False only after a logged error.
    ''' </summary>
    Shared Function UpdateItemSellprice1(ByVal ITemCode As Integer, ByVal SellPrice As Decimal) As Boolean
        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Try
                Using CMD As New SqlClient.SqlCommand("update items set sellprice=@price where serial=@serial", CN)
                    With CMD.Parameters
                        .AddWithValue("@serial", ITemCode)
                        .AddWithValue("@price", SellPrice)
                    End With
                    CN.Open()
                    CMD.ExecuteNonQuery()
                    CN.Close()
                    Return True
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " :: @ mcshared.itemaccount.UpdateItemSellprice1")
                Return False
            End Try
        End Using
    End Function

    Shared Sub UpdateItemBuyPrice_InTrans(ByVal _ITemCode As Integer, ByVal _BuyPrice As Decimal, _
                                           ByVal _ExWorkBuyPrice As OptionalParameters.OptionalDecimal, _
                                           ByVal _ExWorkCostCoin As OptionalParameters.OptionalInteger, _
                                           ByVal _DBTrans As SqlClient.SqlTransaction)

        Using CMD As New SqlClient.SqlCommand("update items set buyprice=@price" & _
                                              IIf(_ExWorkBuyPrice.Enabled, ",exwork=@exwork", "") & _
                                              IIf(_ExWorkCostCoin.Enabled, ",costcoin=@costcoin", "") & _
                                              " where serial=@serial", _DBTrans.Connection, _DBTrans)
            With CMD.Parameters
                .AddWithValue("@serial", _ITemCode)
                .AddWithValue("@price", _BuyPrice)
                If _ExWorkBuyPrice.Enabled Then .AddWithValue("@exwork", _ExWorkBuyPrice.Value)
                If _ExWorkCostCoin.Enabled Then .AddWithValue("@costcoin", _ExWorkCostCoin.Value)
            End With
            CMD.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Casting before MAX gives a numeric maximum. For example, batches '7', '12' and 'A3' give 12,
    ''' where a plain string MAX would give '7'.
    ''' </summary>
    Shared Function GetMaxBatchNo_forSpecificItem_or_All_Items_NoExHandling(Optional ByVal ItemCode_ As Integer = 0) As Integer
        Using CN As New SqlClient.SqlConnection(GetConStr)
            Try
                ' Only batch numbers of digits alone are cast and compared; ISNUMERIC also takes
                ' 1.5 or a lone sign, which do not cast to Int.
                ' An ItemCode_ of 0 searches every item. The result is 0 both when no numeric
                ' batch exists and on error.
                Using CMD As New SqlClient.SqlCommand("SELECT isnull(MAX(CAST(batchno AS Int)),0) " & _
                                                      "FROM itemmoves WHERE batchno NOT LIKE '%[a-z]%' AND ISNUMERIC(batchno)=1 AND LTRIM(RTRIM(batchno)) NOT LIKE '%[^0-9]%'" & _
                                                      IIf(ItemCode_ = 0, "", " and itemcode=@itemcode"), cn)
                    With CMD.Parameters
                        If ItemCode_ <> 0 Then .AddWithValue("@itemcode", ItemCode_)
                    End With
                    CN.Open()
                    ' A missing result cannot occur, because the ISNULL in the query already maps
                    ' no rows to 0.
                    Dim Res As Integer = CInt(CMD.ExecuteScalar)
                    CN.Close()
                    Return Res
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " :: @ItemAccount.GetMaxBatchNo_forSpecificItem_NoExHandling")
                Return 0
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the serials of every tree group whose treetext starts with the parent's treetext,
    ''' including the parent itself. For example, a parent text of "01" matches "01", "0105" and
    ''' "01A". An unknown parent makes the subquery NULL, so LIKE matches nothing and the list is
    ''' empty. Errors give Nothing.
    ''' </summary>
    Shared Function GetAllTreeNodes_Ids_UnderSpecificTreeNode_By_ParentNodeID(ByVal ParentNodeID As Integer) As List(Of Integer)
        Using CN As New SqlClient.SqlConnection(GetConStr())
            Try
                ' LIKE wildcard characters such as _ inside a stored treetext also act as
                ' wildcards in this match.
                Using DA As New SqlClient.SqlDataAdapter("select serial from treegroups where treetext like (select t.treetext from treegroups t where t.serial=@serial) + '%'", CN)
                    With DA.SelectCommand.Parameters
                        .AddWithValue("@serial", ParentNodeID)
                    End With
                    Dim Result As New List(Of Integer)
                    Using dt As New DataTable("D")
                        DA.Fill(dt)
                        For Each r As DataRow In dt.Rows
                            ' The serial is added through an implicit conversion from the row's
                            ' object value.
                            Result.Add(r.Item(0))
                        Next
                    End Using
                    Return Result
                End Using
            Catch ex As Exception
                LogError(ex.ToString + ":: @ItemAccount.GetAllTreeNodes_Ids_UnderSpecificTreeNode_By_ParentNodeID")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Creates an item through the additem procedure in its own transaction. Optionally it stores a
    ''' picture thumbnail and, for large-pack items, a relation to a smaller item, both in the same
    ''' transaction. The outcome is in AddStatus and NewID, and an exception gives Nothing instead
    ''' of a result.
    ''' </summary>
    Shared Function AddNewItem( _
                ByVal Name As String, _
                ByVal Unit As String, _
                ByVal Code As String, _
                ByVal Supplier As Integer, _
                ByVal MainGroup As Integer, _
                ByVal SubGroup As Integer, _
                ByVal Group3 As Integer, _
                ByVal Group4 As Integer, _
                ByVal BuyPrice As Decimal, _
                ByVal SellPrice As Decimal, _
                ByVal SellPrice2 As Decimal, _
                ByVal SellPrice3 As Decimal, _
                ByVal SellPrice4 As Decimal, _
                ByVal MinSellPrice As Decimal, _
                ByVal HasBatchNo As Boolean, _
                ByVal MinStock As Decimal, _
                ByVal MaxStock As Decimal, _
                ByVal SalesTaxes As Decimal, _
                ByVal Status As SystemEnums.EnumStatus, _
                ByVal Partno As String, _
                ByVal OrderQty As Decimal, _
                ByVal Remarks As String, _
                ByVal IsRaw As Boolean, _
                ByVal IsProduct As Boolean, _
                ByVal _ItemType As SystemEnums.ItemType, _
                ByVal TreeGroup As Integer, _
                ByVal SmallItemCode As Integer, _
                ByVal SmallItemQty As Integer, _
                ByVal UpdateCacheStatusAfterAdd As Boolean, _
                ByVal branch_ As Integer, _
                Optional ByVal Img_BytesArray As Byte() = Nothing, _
                Optional ByVal DBConnectionString_OverRide_ As String = "") As AddNewItemResult
        ' When an override connection string is given, the database name is read through a
        ' SoftexSQLDB on that string, so the picture DAO targets the same database as the insert.
        Dim ConnStr As String = GetConStr()
        Dim DatabaseName_ As String = DB.GetDBName()
        If DBConnectionString_OverRide_.Trim.Length > 0 Then
            ConnStr = DBConnectionString_OverRide_
            Dim SoftexDB As New SoftexSQLDB(ConnStr)
            DatabaseName_ = SoftexDB.GetDBName()
        End If
        Dim Result As New AddNewItemResult
        Using CN As New SqlClient.SqlConnection(ConnStr)
            Dim CMD As SqlClient.SqlCommand
            Dim Trans As SqlClient.SqlTransaction = Nothing
            Try
                CN.Open()
                Trans = CN.BeginTransaction
                CMD = DB.GetCommand("additem", CN, Trans, True, True, True, True)
                With CMD.Parameters
                    .AddWithValue("@name", Name)
                    .AddWithValue("@unit", Unit)
                    .AddWithValue("@code", Code)
                    .AddWithValue("@supplier", Supplier)
                    .AddWithValue("@maingroup", MainGroup)
                    .AddWithValue("@subgroup", SubGroup)
                    .AddWithValue("@group3", Group3)
                    .AddWithValue("@group4", Group4)
                    .AddWithValue("@buyprice", BuyPrice)
                    .AddWithValue("@sellprice", SellPrice)
                    .AddWithValue("@sellprice2", SellPrice2)
                    .AddWithValue("@sellprice3", SellPrice3)
                    .AddWithValue("@sellprice4", SellPrice4)
                    .AddWithValue("@minsellprice", MinSellPrice)
                    ' The flag parameters @hasbatchno and @updatecache are added only when True.
                    ' When False they are left out, and the procedure's own defaults apply.
                    If HasBatchNo = True Then .AddWithValue("@hasbatchno", 1)
                    .AddWithValue("@minstock", MinStock)
                    .AddWithValue("@maxstock", MaxStock)
                    .AddWithValue("@salestaxes", SalesTaxes)
                    .AddWithValue("@status", Status)
                    .AddWithValue("@partno", Partno)
                    .AddWithValue("@orderqty", OrderQty)
                    .AddWithValue("@remarks", Remarks)
                    .AddWithValue("@branch", branch_)
                    If IsRaw = True Then
                        .AddWithValue("@israw", 1)
                    Else
                        .AddWithValue("@israw", "0")
                    End If
                    If IsProduct = True Then
                        .AddWithValue("@isproduct", 1)
                    Else
                        .AddWithValue("@isproduct", "0")
                    End If
                    .AddWithValue("@itemtype", CInt(_ItemType))
                    .AddWithValue("@treegroup", TreeGroup)
                    If UpdateCacheStatusAfterAdd = True Then .AddWithValue("@updatecache", 1)
                End With
                CMD.ExecuteNonQuery()
                ' The procedure reports duplicates through negative codes: -1 for part number, -2
                ' for code and -3 for name. Any other non-positive value leaves AddStatus at
                ' NotAdded.
                Dim NewID As Integer = CInt(CMD.Parameters("@newcode").Value)

                Select Case NewID
                    Case -1 : Result.AddStatus = AddNewItemResult.enumresult.Partno_AlreadyExists
                    Case -2 : Result.AddStatus = AddNewItemResult.enumresult.Code_AlreadyExists
                    Case -3 : Result.AddStatus = AddNewItemResult.enumresult.Name_AlreadyExists
                End Select

                ' The image is decoded, shrunk by GetThumbnail and saved with the original bytes
                ' inside Trans. A failed save throws, which reaches the Catch and rolls back the
                ' item insert.
                If Not IsNothing(Img_BytesArray) Then
                    Using MS As New System.IO.MemoryStream(Img_BytesArray)
                        Using IMG As Image = Drawing.Image.FromStream(MS)
                            Using ITEMPICSDAO As New Pics_DAO(ConnStr, DatabaseName_)
                                Using bmp As New Bitmap(ITEMPICSDAO.GetThumbnail(IMG))
                                    If ITEMPICSDAO.SaveData(0, Img_BytesArray, 0, NewID, 1, ITEMPICSDAO.GetByteArray_FromImage(bmp), Trans).Result_ = SoftexDAO.Result.Success Then
                                        'well done
                                    Else
                                        Throw New Exception("Internal DAO Error @ McShared_Pics_DAO.SaveData , Returned Failure")
                                    End If
                                End Using
                            End Using
                        End Using
                    End Using
                End If

                ' The relation to the smaller item is written only for Large_Pack_Item, and only
                ' when both the small item code and its quantity are positive. Otherwise the item
                ' is created with no relation.
                Select Case _ItemType
                    Case SystemEnums.ItemType.Large_Pack_Item
                        If (SmallItemQty > 0) And (SmallItemCode > 0) Then
                            ItemsRelationsAccount.AddNew_InTrans(NewID, SmallItemCode, SmallItemQty, CN, Trans)
                        End If
                End Select


                ' Only a positive NewID commits. Otherwise the transaction is never committed
                ' before the connection is disposed, and the result keeps its duplicate or
                ' NotAdded status with NewID 0.
                If NewID > 0 Then
                    Trans.Commit()
                    CN.Close()
                    Result.AddStatus = AddNewItemResult.enumresult.Success
                    Result.NewID = NewID
                End If
            Catch ex As Exception
                LogError(ex.ToString + " @ : ItemAccount.AddNewItem")
                If Not IsNothing(Trans) Then Trans.Rollback()
                ' On an exception this returns Nothing instead of a result flagged GeneralError,
                ' so callers must test for Nothing as well as AddStatus.
                Return Nothing
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Lists the distinct non-empty batch numbers used in moves of items flagged hasbatchno=1.
    ''' Filters are appended as their arguments are set: item, store, main group, date range, a
    ''' partial batch number and document types. For example, a BatchNo of "12" matches "A12B".
    ''' Errors give Nothing.
    ''' </summary>
    Shared Function GetItemsBatchNoDataTable(ByVal ItemCode As Integer, ByVal Interval As DataStructures.ObjDateFilter, ByVal BatchNo As String, Optional ByVal _StoreCode As Integer = 0, Optional ByVal _MainGroup As Integer = 0, Optional ByVal _DocTypeLst As List(Of Integer) = Nothing) As DataTable
        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Try
                Using CMD As New SqlClient.SqlCommand("select batchno from itemmoves i where batchno<>'' and itemcode in (select serial from items where hasbatchno=1)", CN)
                    With CMD
                        If ItemCode > 0 Then
                            .CommandText &= " and itemcode=@itemcode"
                            .Parameters.AddWithValue("@itemcode", ItemCode)
                        End If
                        If _StoreCode > 0 Then
                            .CommandText &= " and i.store=@Store"
                            .Parameters.AddWithValue("@store", _StoreCode)
                        End If
                        If _MainGroup > 0 Then
                            .CommandText &= " and itemcode in (select serial from items where maingroup=@maingroup)"
                            .Parameters.AddWithValue("@maingroup", _MainGroup)
                        End If
                        If Interval.Enabled Then
                            .CommandText &= " and movedate between @startx and @endx"
                            .Parameters.AddWithValue("@startx", Interval.FromDate)
                            .Parameters.AddWithValue("@endx", Interval.ToDate)
                        End If
                        If BatchNo.Trim.Length > 0 Then
                            .CommandText &= " and batchno like '%'+@batchno+'%'"
                            .Parameters.AddWithValue("@batchno", BatchNo)
                        End If

                        ' The document-type IDs are joined with commas into an IN list; for
                        ' example, 3, 5 and 9 give "doctype in (3,5,9)".
                        If Not IsNothing(_DocTypeLst) Then
                            Dim sb As New System.Text.StringBuilder
                            For Each DocTypeID As Integer In _DocTypeLst
                                If sb.Length > 0 Then sb.Append(",")
                                sb.Append(DocTypeID)
                            Next
                            .CommandText &= " and i.document in (select serial from documents where doctype in (" & sb.ToString & "))"
                        End If

                        ' GROUP BY comes last so every filter above lands in the WHERE clause, and
                        ' it collapses repeated moves into one row per batch.
                        .CommandText &= " group by batchno"


                    End With
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        ' Not wrapped in Using, because the table is returned to the caller.
                        Dim dt As New DataTable("d")
                        DA.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " :: @ Mc_Shared.ItemAccount.GetItemsBatchNoDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the rows of the getfifodetails procedure for this item, one store and a cutoff date.
    ''' The connection is never opened here; DataAdapter.Fill opens a closed connection itself and
    ''' closes it again.
    ''' </summary>
    Function GetFifoInventoryDetailsDataTable(ByVal _StoreCode As Integer, ByVal _TillDate As Integer) As DataTable
        Using CN As New SqlClient.SqlConnection(ConnStr)
            Try
                Dim dt As New DataTable("d")
                Using CMD As New SqlClient.SqlCommand("getfifodetails", CN)
                    CMD.CommandType = CommandType.StoredProcedure
                    With CMD.Parameters
                        .AddWithValue("@codex", Me.Serial)
                        .AddWithValue("@storecode", _StoreCode)
                        .AddWithValue("@tilldate", _TillDate)
                    End With
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        DA.Fill(dt)
                    End Using
                End Using
                Return dt
            Catch ex As Exception
                LogError(ex.ToString + " :: @ MC_shared.ItemAccount.GetFifoInventoryDetails")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Net quantity of one item per store, optionally filtered by c1, c2 and one store. It can also
    ''' split rows by c1 and c2 and add the quantity under active locks in each store.
    ''' </summary>
    Shared Function GetItemInventory_OverStores(ByVal Item As Integer, ByVal C1 As Integer, ByVal C2 As Integer, ByVal ShowC1C2Columns As Boolean, ByVal ShowLockedItemsColumns_ As Boolean, Optional ByVal StoreID As Integer = 0) As DataTable
        Dim QtyTable As New DataTable("d")
        Using CN As New SqlClient.SqlConnection(GetConStr)
            Dim SQLCMD As New System.Text.StringBuilder("select store,SUM(qtyin-qtyout)as QTY")
            With SQLCMD
                If ShowC1C2Columns = True Then .Append(",c1,c2")
                ' The subquery sums ClientsItemsLocks rows for the same item and store that have
                ' Locked status and a validity not earlier than dbo.gdatex(getdate()). No such
                ' rows give 0 through ISNULL.
                If ShowLockedItemsColumns_ Then .Append(",isnull((select sum(l.qty) from ClientsItemsLocks l where l.itemcode=@item and l.store=itemmoves.store and lockstatus=@lockedStatus and lockvalidtill>=dbo.gdatex(getdate())),0) as LockedItemsQty")
                .Append(" from itemmoves where itemcode=@item")
                If C1 <> 0 Then .Append(" and c1=@c1")
                If C2 <> 0 Then .Append(" and c2=@c2")
                If StoreID <> 0 Then .Append(" and store=@storeid")
                .Append(" group by store")
                ' c1 and c2 must be grouped whenever they are selected, so this condition has to
                ' match the one that adds them to the select list.
                If ShowC1C2Columns = True Then .Append(",c1,c2")
            End With
            Try
                Using DA As New SqlClient.SqlDataAdapter(SQLCMD.ToString, CN)
                    With DA.SelectCommand.Parameters
                        .AddWithValue("@item", Item)
                        If C1 <> 0 Then .AddWithValue("@c1", C1)
                        If C2 <> 0 Then .AddWithValue("@c2", C2)
                        If StoreID <> 0 Then .AddWithValue("@storeid", StoreID)
                        If ShowLockedItemsColumns_ = True Then .AddWithValue("@lockedStatus", ClientsItemsLocks_DAO.EnumLockStatus.Locked)
                    End With
                    DA.Fill(QtyTable)
                End Using
            Catch ex As Exception
                ThrowError(ex.ToString + " :: ItemAccount.GetItemInventory_OverStores")
                Return Nothing
            End Try
        End Using
        Return QtyTable
    End Function

    ''' <summary>
    ''' Asks dbo.GetItemStringCodeHeadCount whether a code string is in use, on its own connection.
    ''' A result of 0 means False and anything else True. Errors are logged and rethrown.
    ''' </summary>
    Shared Function IsItemCodeStringExists_NoExceptionHandling(ByVal _ItemCode As String) As Boolean
        ' The connection is not in a Using, so it is closed on success and closed and disposed in
        ' the Catch.
        Dim OpenConnection As New SqlClient.SqlConnection(GetConStr)
        Using CMD As New SqlClient.SqlCommand("select dbo.GetItemStringCodeHeadCount(@code)", OpenConnection)
            With CMD.Parameters
                .AddWithValue("@code", _ItemCode)
            End With
            Try
                OpenConnection.Open()
                Dim Result As Boolean
                If CMD.ExecuteScalar = 0 Then
                    Result = False
                Else
                    Result = True
                End If
                OpenConnection.Close()
                Return Result
            Catch ex As Exception
                ' In a single-line If, both statements after the colon belong to the condition, so
                ' Dispose also runs only when the connection was open.
                If OpenConnection.State = ConnectionState.Open Then OpenConnection.Close() : OpenConnection.Dispose()
                LogError(ex.ToString + " :: ItemAccount.IsItemCodeStringExists_NoExceptionHandling Not in Transaction , Input ItemCode: " & _ItemCode)
                Throw ex
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same check, but run on the transaction's connection, so it also sees codes inserted earlier
    ''' in that transaction and not yet committed.
    ''' </summary>
    Shared Function IsItemCodeStringExists_NoExceptionHandling(ByVal _ItemCode As String, ByVal _DbTrans As SqlClient.SqlTransaction) As Boolean
        Using CMD As New SqlClient.SqlCommand("select dbo.GetItemStringCodeHeadCount(@code)", _DbTrans.Connection, _DbTrans)
            With CMD.Parameters
                .AddWithValue("@code", _ItemCode)
            End With
            Try
                If CMD.ExecuteScalar = 0 Then
                    Return False
                Else
                    Return True
                End If
            Catch ex As Exception
                LogError(ex.ToString + " :: ItemAccount.IsItemCodeStringExists_NoExceptionHandling Within Transaction , Input ItemCode: " & _ItemCode)
                Throw ex
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Finds where a code string is already used: as an item's main code, as an alternative
    ''' barcode, or as a pack code, each check switched on separately. Each match adds a row holding
    ''' the item name and a details label, and the exclusion serials leave out the record being
    ''' edited. An empty table with only the details column means no match; errors give Nothing.
    ''' </summary>
    Shared Function GetAllItemsCodesLocations_NoExceptionHandling(ByVal _ItemCode As String, ByVal _MainItemCodeToExclude As Integer, ByVal _BarCodeItemCodeToExclude As Integer, ByVal _ItemsPacksSerialToExclude As Integer, _
                                                                  ByVal _CheckMainItemsTable As Boolean, ByVal _CheckAlternativeBarCodes As Boolean, ByVal _CheckItemsPacks As Boolean) As DataTable
        Using CN As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim dt As New DataTable("D")
                ' One command is reused. Each check replaces CommandText but keeps @code, so all
                ' three queries bind the same value.
                Using CMD As New SqlClient.SqlCommand("", CN)
                    With CMD.Parameters
                        .AddWithValue("@code", _ItemCode)
                    End With

                    CN.Open()

                    If _CheckMainItemsTable Then
                        ' The exclusion serials are written into the SQL text as numbers; a value
                        ' of 0 leaves out the exclusion.
                        CMD.CommandText = "select name as MainItemCode from items where code=@code" & IIf(_MainItemCodeToExclude = 0, "", " and serial<>" & _MainItemCodeToExclude)
                        Using DA2 As New SqlClient.SqlDataAdapter(CMD)
                            ' Each query names its column differently, so each Fill into the same
                            ' table adds a new column. The rows from earlier queries hold DBNull
                            ' in the columns added later.
                            DA2.Fill(dt)
                        End Using
                    End If

                    If _CheckAlternativeBarCodes Then
                        CMD.CommandText = "select i.name as BarCodeItem from items i inner join ItemBarCodes ib on ib.itemcode=i.serial and ib.code=@code" & IIf(_BarCodeItemCodeToExclude = 0, "", " and ib.itemcode<>" & _BarCodeItemCodeToExclude)
                        Using DA2 As New SqlClient.SqlDataAdapter(CMD)
                            DA2.Fill(dt)
                        End Using
                    End If

                    If _CheckItemsPacks Then
                        CMD.CommandText = "select i.name as ItemPack from items i inner join itempacks ib on ib.itemcode=i.serial and ib.code=@code" & IIf(_ItemsPacksSerialToExclude = 0, "", " and ib.serial<>" & _ItemsPacksSerialToExclude)
                        Using DA2 As New SqlClient.SqlDataAdapter(CMD)
                            DA2.Fill(dt)
                        End Using
                    End If

                    CN.Close()
                End Using

                dt.Columns.Add("details")
                ' Each row came from one query, so exactly one source column is non-null. That
                ' column picks the prefix written into details.
                For Each dr As DataRow In dt.Rows
                    If Not IsNothing(dt.Columns("MainItemCode")) AndAlso Not IsDBNull(dr("MainItemCode")) Then dr.Item("details") = "كارت صنف رئيسى: " & dr.Item("mainitemcode")
                    If Not IsNothing(dt.Columns("BarCodeItem")) AndAlso Not IsDBNull(dr("BarCodeItem")) Then dr.Item("details") = "كود بديل داخل: " & dr.Item("BarCodeItem")
                    If Not IsNothing(dt.Columns("ItemPack")) AndAlso Not IsDBNull(dr("ItemPack")) Then dr.Item("details") = "كود لعبوة داخل: " & dr.Item("ItemPack")
                Next
                ' Marks the rows as Unchanged so the added details values do not appear as pending
                ' edits.
                dt.AcceptChanges()

                Return dt

            Catch ex As Exception
                LogError(ex.ToString + " :: @ItemAccount.GetAllItemsCodesLocations_NoExceptionHandling , For ItemCode: " & _ItemCode)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the serial of the first subgroup with exactly this name, using the given connection
    ''' string. No match and errors both give 0.
    ''' </summary>
    Shared Function GetSubGroupID_ViaName(ByVal AccountName As String, ByVal DBConnString As String) As Integer
        Using CN As New SqlClient.SqlConnection(DBConnString)
            Try
                Using DA As New SqlClient.SqlDataAdapter("select serial from subgroups where name=@name", CN)
                    With DA.SelectCommand.Parameters
                        .AddWithValue("@name", AccountName)
                    End With
                    Using dt As New DataTable("D")
                        DA.Fill(dt)
                        If dt.Rows.Count = 0 Then Return 0
                        Return dt.Rows(0).Item("serial")
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " :: @SupplierAccount.GetSubGroupID_ViaName")
                Return 0
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same lookup against maingroups: the first serial with the name, or 0 when none is found or
    ''' on error.
    ''' </summary>
    Shared Function GetMainGroupID_ViaName(ByVal AccountName As String, ByVal DBConnString As String) As Integer
        Using CN As New SqlClient.SqlConnection(DBConnString)
            Try
                Using DA As New SqlClient.SqlDataAdapter("select serial from maingroups where name=@name", CN)
                    With DA.SelectCommand.Parameters
                        .AddWithValue("@name", AccountName)
                    End With
                    Using dt As New DataTable("D")
                        DA.Fill(dt)
                        If dt.Rows.Count = 0 Then Return 0
                        Return dt.Rows(0).Item("serial")
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " :: @SupplierAccount.GetMainGroupID_ViaName")
                Return 0
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns every itembarcodes row, or only those of one item when ItemCode is not 0. The item
    ''' code is written into the SQL text as a number.
    ''' </summary>
    Shared Function GetItemAlternativeCodesDataTable(Optional ByVal ItemCode As Integer = 0) As DataTable
        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Try
                Dim dt As New DataTable("d")
                Using DA As New SqlClient.SqlDataAdapter("select * from itembarcodes" & IIf(ItemCode = 0, "", " where itemcode=" & ItemCode), CN)
                    DA.Fill(dt)
                End Using
                Return dt
            Catch ex As Exception
                LogError(ex.ToString + " :: MCShared.ItemAccount.GetItemAlternativeCodesDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Replaces all alternative barcodes of an item: it deletes the old rows, inserts each code
    ''' trimmed, and writes a user-log entry listing the codes before and after, all in one
    ''' transaction. An empty Codes_ leaves the item with none. The itembarcodes sync key is updated
    ''' only after the commit succeeds.
    ''' </summary>
    Shared Function UpdateItemAlternativeBarcodes(ByVal ItemSerial_ As Integer, ByVal ItemName_ As String, ByVal Codes_ As List(Of String), ByVal OriginalCodes_BeforeUpdate_ForHistoryTracking_ As List(Of String)) As Boolean
        Using CN As New SqlClient.SqlConnection(GetConStr)
            Dim Trans As SqlClient.SqlTransaction = Nothing
            Try
                CN.Open()
                Trans = CN.BeginTransaction

                Dim CMD As New SqlClient.SqlCommand("delete from itembarcodes where itemcode=@itemcode", CN, Trans)
                With CMD.Parameters
                    .AddWithValue("@itemcode", ItemSerial_)
                End With
                CMD.ExecuteNonQuery()

                CMD.CommandText = "insert into itembarcodes (itemcode,code) values (@itemcode,@code)"
                ' @code is added once and its value is reset on each loop, while @itemcode stays
                ' from the delete statement, so one command serves both statements.
                CMD.Parameters.Add("@code", SqlDbType.NVarChar)
                For Each Code_Text As String In Codes_
                    CMD.Parameters("@code").Value = Code_Text.Trim
                    CMD.ExecuteNonQuery()
                Next

                Dim SbTitle As String = "تعديل الأكواد البديلة على الصنف: " & ItemName_
                Dim sbDetails As New System.Text.StringBuilder("تعديل الأكواد البديلة على الصنف: ")
                With sbDetails
                    .Append(ItemName_).Append(Environment.NewLine).Append("*** الأكواد البديلة قبل التعديل ***")
                    For Each OldCode As String In OriginalCodes_BeforeUpdate_ForHistoryTracking_
                        .Append(Environment.NewLine).Append(OldCode)
                    Next
                    .Append(Environment.NewLine).Append(Environment.NewLine)
                    .Append("*** الأكواد البديلة بعد التعديل ***")
                    For Each newCode As String In Codes_
                        .Append(Environment.NewLine).Append(newCode)
                    Next
                End With
                ' The log entry is written inside the same transaction, so a rollback also removes
                ' it.
                MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(StartupRoutines.Scode, SystemEnums.EnumEntityType.Items, ItemSerial_, sbDetails.ToString, MCUsersLogs_DAO.EnumActionCategory.Edit, 0, SbTitle, Trans)

                Trans.Commit()
                CN.Close()
                UpdateKey("itembarcodes", "")
                Return True
            Catch ex As Exception
                If Not IsNothing(Trans) Then Trans.Rollback()
                LogError(ex.ToString + " :: MC_Shared.itemaccount.UpdateItemAlternativeBarcodes")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Marks each non-deleted row of Tbldata with a RowError when its trimmed code is another
    ''' item's alternative barcode or any item's main code. It returns the same table instance,
    ''' changed in place, and opens and closes the connection once per row.
    ''' </summary>
    Shared Function ValidateAlternativeCodes(ByVal ItemCode As Integer, ByVal Tbldata As DataTable) As DataTable
        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            For Each Row As DataRow In Tbldata.Rows
                ' Reading a field of a deleted DataRow throws, so deleted rows are skipped before
                ' any access.
                If Row.RowState = DataRowState.Deleted Then Continue For
                Try
                    Row.RowError = ""
                    CN.Open()
                    ' The items count does not exclude ItemCode, so a code equal to this item's
                    ' own main code is also reported as used.
                    Using CMD As New SqlClient.SqlCommand("select (select count(*) from itembarcodes where code=@code and itemcode<>@itemcode)+(select count(*) from items where code=@code)", CN)
                        With CMD.Parameters
                            .AddWithValue("@code", Row.Item("code").ToString.Trim)
                            .AddWithValue("@itemcode", ItemCode)
                        End With
                        If CMD.ExecuteScalar = 0 Then
                            Row.RowError = ""
                        Else
                            Row.RowError = "هذا الكود مستخدم من قبل ، لا يمكن إدخال أكواد فرعية"
                        End If
                    End Using
                    CN.Close()
                Catch ex As Exception
                    LogError(ex.ToString + " ::: MC_Shared.ItemAccount.ValidateAlternativeCodes")
                    If CN.State = ConnectionState.Open Then CN.Close()
                    ' A failed check leaves a different error text on the row, so the row still
                    ' blocks saving instead of passing unchecked.
                    Row.RowError = "لم يتم التأكد من الكود . . . "
                End Try
            Next
        End Using
        Return Tbldata
    End Function

    ''' <summary>
    ''' Runs the AddItemPrice procedure for one price offer inside the caller's transaction.
    ''' UpdateSyncKey lets batch callers skip the itemprices sync key and update it once after the
    ''' commit. serial_ is ByRef but is only read here.
    ''' </summary>
    Shared Sub AddUpdateItemPriceInTrans( _
                                   ByRef serial_ As Integer, ByVal startdatetime_ As Integer, _
                                   ByVal enddatetime_ As Integer, ByVal itemcode_ As Integer, ByVal status_ _
                                   As SystemEnums.EnumItemPriceStatus, ByVal price_ As Decimal, ByVal fromqty_ _
                                   As Decimal, ByVal toqty_ As Decimal, ByVal packname_ As String, _
                                   ByRef CN As SqlClient.SqlConnection, ByVal DBTrans_ As SqlClient.SqlTransaction, _
                                   ByVal UpdateSyncKey As Boolean, _
                                   ByVal _Discount As Decimal, ByVal _OfferType As ItemAccount.EnumItemPriceOfferType, _
                                   ByVal C1_ As Integer, ByVal C2_ As Integer)
        ' The command gets its connection from GetCommand, and the transaction is attached on the
        ' next line. SqlClient rejects a command on a connection with a pending transaction unless
        ' Transaction is set.
        Using CMD As SqlClient.SqlCommand = DB.GetCommand("AddItemPrice", CN, False, True, False, False)
            CMD.Transaction = DBTrans_
            With CMD.Parameters
                .AddWithValue("@startdatetime", startdatetime_)
                .AddWithValue("@enddatetime", enddatetime_)
                .AddWithValue("@itemcode", itemcode_)
                .AddWithValue("@status", status_)
                .AddWithValue("@price", price_)
                .AddWithValue("@fromqty", fromqty_)
                .AddWithValue("@toqty", toqty_)
                .AddWithValue("@packname", packname_)
                .AddWithValue("@serial", serial_)
                .AddWithValue("@discount", _Discount)
                .AddWithValue("@offertype", _OfferType)
                .AddWithValue("@c1", C1_)
                .AddWithValue("@c2", C2_)
            End With
            CMD.ExecuteNonQuery()

            If UpdateSyncKey Then UpdateKey("itemprices", "")

        End Using
    End Sub

    ''' <summary>
    ''' Replaces all price offers of an item in one transaction: it deletes the existing rows, then
    ''' adds each entry with serial 0 and no per-row sync. An empty list removes every offer. The
    ''' sync key is updated once after the commit.
    ''' </summary>
    Shared Function UpdateItemPricesDataTable(ByVal ItemCode As Integer, ByVal Prices As List(Of ObjItemPrice)) As Boolean
        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Dim Trans As SqlClient.SqlTransaction = Nothing
            Try
                CN.Open()
                Trans = CN.BeginTransaction
                Using CMD As New SqlClient.SqlCommand("delete from itemprices where itemcode=@itemcode", CN, Trans)
                    With CMD.Parameters
                        .AddWithValue("@itemcode", ItemCode)
                    End With
                    CMD.ExecuteNonQuery()
                End Using

                For Each Price As ObjItemPrice In Prices
                    With Price
                        AddUpdateItemPriceInTrans(0, .startdatetime, .enddatetime, ItemCode, .status, .price, .fromqty, .toqty, .packname, CN, Trans, False, .Discount, .OfferType, .C1, .C2)

                    End With
                Next
                Trans.Commit()
                CN.Close()
                UpdateKey("itemprices", "")
                Return True
            Catch ex As Exception
                If Not IsNothing(Trans) Then Trans.Rollback()
                LogError(ex.ToString + " :: MC_Shared.itemaccount.UpdateItemPricesDataTable")
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Chooses the status condition GetItemPricesDataTable puts at the start of its WHERE clause.
    ''' </summary>
    Enum EnumItemPricesStatusFilter
        ShowAll = 0
        ShowActiveOnly = 1
        ShowLimitedTimeOnly = 2
        ShowExpiredOnly = 3
        ShowNotActiveOnly = 4
        ShowAllActive_Active_Plus_LimitedTime_not_expired = 5
    End Enum

    ''' <summary>
    ''' One price offer row. Its fields match the columns AddUpdateItemPriceInTrans writes, and C1
    ''' and C2 default to 0.
    ''' </summary>
    Class ObjItemPrice
        Public serial As Integer
        Public startdatetime As Integer
        Public enddatetime As Integer
        Public itemcode As Integer
        Public status As SystemEnums.EnumItemPriceStatus
        Public price As Decimal
        Public fromqty As Decimal
        Public toqty As Decimal
        Public packname As String = ""
        Public Discount As Decimal
        ''' <summary>
        ''' Special price unless set otherwise.
        ''' </summary>
        Public OfferType As EnumItemPriceOfferType = EnumItemPriceOfferType.SpecialPrice
        Public C1 As Integer = 0
        Public C2 As Integer = 0
    End Class

    ''' <summary>
    ''' Tells whether an offer's price is a fixed special price or a percentage discount on the
    ''' selling price.
    ''' </summary>
    Enum EnumItemPriceOfferType
        SpecialPrice = 0
        DiscountPrecentageOnSellingPrice = 1
    End Enum

    ''' <summary>
    ''' Builds the WHERE clause of a price-offer query from a status filter, optional start and end
    ''' ranges in flat minutes, and the c1/c2 pair. The results are ordered by c1 then c2,
    ''' descending. Unless the admin flag is set, only offers whose c1 and c2 exactly match the
    ''' arguments are returned, so with the defaults only the 0,0 offers are returned.
    ''' </summary>
    Shared Function GetItemPricesDataTable(Optional ByVal ItemCode As Integer = 0, Optional ByVal Filter As EnumItemPricesStatusFilter = EnumItemPricesStatusFilter.ShowAll, Optional ByVal _FilterByOfferStartDate_FlatMinute As DataStructures.ObjRangeFilter = Nothing, Optional ByVal _FilterByOfferEndDate_FlatMinute As DataStructures.ObjRangeFilter = Nothing, Optional ByVal C1_ As Integer = 0, Optional ByVal C2_ As Integer = 0, Optional ByVal ShowAllItemC1C2Offers_ForAdminBackOfficeUse_ As Boolean = False) As DataTable
        Dim Gstatus As String = ""
        Select Case Filter
            ' ShowAll uses the condition serial>0, so every later condition can start with " and".
            Case EnumItemPricesStatusFilter.ShowAll : Gstatus = " serial>0"
            Case EnumItemPricesStatusFilter.ShowActiveOnly : Gstatus = " status=" & SystemEnums.EnumItemPriceStatus.Active
            Case EnumItemPricesStatusFilter.ShowLimitedTimeOnly : Gstatus = " status=" & SystemEnums.EnumItemPriceStatus.LimitedTime
            ' Expired means LimitedTime offers whose dbo.flatminute(enddatetime) is below the
            ' server's current flat minute, as GetServerFlatMinute returns it.
            Case EnumItemPricesStatusFilter.ShowExpiredOnly : Gstatus = " dbo.flatminute(enddatetime)<" & GetServerFlatMinute() & " and status=" & SystemEnums.EnumItemPriceStatus.LimitedTime
            Case EnumItemPricesStatusFilter.ShowNotActiveOnly : Gstatus = " status=" & SystemEnums.EnumItemPriceStatus.NotActive
            ' Here enddatetime is compared directly with the server flat minute, without
            ' dbo.flatminute. Active offers always pass, and LimitedTime offers pass while their
            ' end is still in the future.
            Case EnumItemPricesStatusFilter.ShowAllActive_Active_Plus_LimitedTime_not_expired : Gstatus = " ((status=" & SystemEnums.EnumItemPriceStatus.Active & ") or (status=" & SystemEnums.EnumItemPriceStatus.LimitedTime & " and enddatetime>" & GetServerFlatMinute() & "))"
        End Select

        If Not IsNothing(_FilterByOfferStartDate_FlatMinute) Then
            If _FilterByOfferStartDate_FlatMinute.Enabled Then
                ' The range bounds are cast to Integer and written into the text. For example, the
                ' range 100 to 200 gives " and startdatetime between 100 and 200".
                Gstatus &= " and startdatetime between " & CInt(_FilterByOfferStartDate_FlatMinute.FromValue) & " and " & CInt(_FilterByOfferStartDate_FlatMinute.ToValue)
            End If
        End If

        If Not IsNothing(_FilterByOfferEndDate_FlatMinute) Then
            If _FilterByOfferEndDate_FlatMinute.Enabled Then
                Gstatus &= " and enddatetime between " & CInt(_FilterByOfferEndDate_FlatMinute.FromValue) & " and " & CInt(_FilterByOfferEndDate_FlatMinute.ToValue)
            End If
        End If


        If ShowAllItemC1C2Offers_ForAdminBackOfficeUse_ = False Then
            Gstatus &= " and c1=@c1 and c2=@c2"
        End If


        Using CN As New SqlClient.SqlConnection(DB.ExposeDbCnString(1234))
            Try
                ' A non-zero ItemCode is written into the SQL text as a number. A value of 0
                ' returns offers for every item.
                Using DA As New SqlClient.SqlDataAdapter("select * from itemprices where " & Gstatus & IIf(ItemCode = 0, "", " and itemcode=" & ItemCode) & " order by c1 desc,c2 desc", cn)
                    With DA.SelectCommand.Parameters
                        If ShowAllItemC1C2Offers_ForAdminBackOfficeUse_ = False Then
                            .AddWithValue("@c1", C1_)
                            .AddWithValue("@c2", C2_)
                        End If
                    End With
                    Dim DT As New DataTable("d")
                    DA.Fill(DT)
                    Return DT
                End Using
            Catch ex As Exception
                LogError(ex.ToString + " ::: Mc_shared.itemaccount.GetITemPricesDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' There is nothing to release, so this only records that Dispose was called.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Finalization is suppressed even though the class declares no finalizer.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Result of the balance queries. Qty2 is the second-unit quantity; it stays 0 when dual
    ''' quantities are not requested on the direct path.
    ''' </summary>
    Class ObjStockBalance
        Public Qty As Decimal
        Public Qty2 As Decimal
    End Class

    ''' <summary>
    ''' HasData tells a real last move apart from the zeroed defaults returned when there is no
    ''' match or an error.
    ''' </summary>
    Class ObjLastMoveDetails
        Public HasData As Boolean = False
        Public PriceBeforeDiscount As Decimal
        Public Discount As Decimal
        Public DiscountPrecentage As Decimal
        Public SalesTaxes As Decimal
        Public MoveDate As Integer
        Public Document As Integer
    End Class

    ''' <summary>
    ''' Starts as NotAdded with NewID 0. AddNewItem sets Success and NewID only after committing,
    ''' and sets a duplicate status from the procedure's negative codes. The code shown here never
    ''' sets GeneralError.
    ''' </summary>
    Class AddNewItemResult
        Public AddStatus As EnumResult = EnumResult.NotAdded
        Public NewID As Integer

        Enum EnumResult
            NotAdded = 0
            GeneralError = 1
            Success = 2
            Partno_AlreadyExists = 3
            Code_AlreadyExists = 4
            Name_AlreadyExists = 5
        End Enum
    End Class

End Class
