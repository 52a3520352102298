' Builds the read-only data behind inventory reports: valuation ledgers priced by average or FIFO
' cost, FIFO detail for one item, stock below a minimum or above a maximum, items with no
' movement, and a detailed list of moves. Each method opens its own SqlConnection and lets
' SqlDataAdapter.Fill open and close it, so the methods share no state and can be called in any
' order. A zero item, store, supplier or group argument means no filter on that column, and dates
' are integers compared directly with itemmoves.movedate. On failure the error is logged, and the
' method returns either Nothing or a table renamed "err", so callers must check for the signal
' that method uses.
Imports System.Data.SqlClient
Imports System.Text

Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class ReportsDB
    Public Shared Function GetInventoryAccountingReportOnAvgBPrice(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal StoreCode As Integer, ByVal ItemCode As Integer, ByVal ShowMoves As Boolean, ByVal ShowStartBalances As Boolean) As DataSet
        Dim DS As New DataSet("D")
        Using Cn As New SqlConnection(GetConStr)
            Try
                If ShowStartBalances Then
                    Dim DT1 As New DataTable("items")
                    ' Lists only standard items with at least one move on or before @endx,
                    ' counting only moves in the chosen store when StoreCode is non-zero, and
                    ' narrows to one item when ItemCode is non-zero. The stock function receives
                    ' StoreCode exactly as given, 0 included, while the price function receives
                    ' SQL null in place of 0.
                    Using Cmd As New SqlCommand("select items.serial,dbo.GetStockat(items.serial," & StoreCode & ",@startx-1) as startb,dbo.getavgbprice(items.serial,@startx-1," & IIf(StoreCode = 0, "null", StoreCode) & ") as price from items where items.itemtype=" & SystemEnums.ItemType.StandardItem & " and serial in (select itemcode from itemmoves where movedate<=@endx" & IIf(StoreCode = 0, "", " and store=" & StoreCode) & ")" & IIf(ItemCode = 0, "", " and items.serial=" & ItemCode), Cn)
                        ' Raises the timeout tenfold, so the default 30 seconds becomes 300; the
                        ' query calls two scalar functions for every item row.
                        Cmd.CommandTimeout *= 10
                        With Cmd.Parameters
                            .AddWithValue("@startx", _FromDate)
                            .AddWithValue("@endx", _ToDate)
                        End With
                        Using da As New SqlDataAdapter(Cmd)
                            da.Fill(DT1)
                            DS.Tables.Add(DT1)
                        End Using
                    End Using
                End If
                If ShowMoves Then
                    Dim DT2 As New DataTable("moves")
                    ' Rows where qtyin equals qtyout carry no net quantity and are left out.
                    ' Within one date, rows are sorted by dbo.GetDocumentMoveOrder, then by qtyout
                    ' ascending, then by document serial. So when the document order is equal, a
                    ' row with qtyout 0 comes before one with qtyout 5.
                    Using Cmd As New SqlCommand("select im.movedate,im.itemcode,im.qtyin,im.qtyout,im.price,d.doctype,d.code,d.sidecode from (itemmoves im inner join documents d on d.serial=im.document) inner join items on im.itemcode=items.serial where im.qtyin<>im.qtyout and items.itemtype=" & SystemEnums.ItemType.StandardItem & " and im.movedate between " & _FromDate & " and " & _ToDate & IIf(ItemCode = 0, "", " and im.itemcode=" & ItemCode) & IIf(StoreCode = 0, "", " and im.store=" & StoreCode) & " order by im.movedate,dbo.GetDocumentMoveOrder(d.doctype,d.serial),im.qtyout,d.serial", Cn)
                        Cmd.CommandTimeout *= 10
                        Using da As New SqlDataAdapter(Cmd)
                            da.Fill(DT2)
                            DS.Tables.Add(DT2)
                        End Using
                    End Using
                End If
            Catch ex As Exception
                LogError(ex.ToString & ": ReportsDB.GetInventoryAccountingReport")
                Return Nothing
            End Try
        End Using
        Return DS
    End Function
    ''' <summary>
    ''' Same shape, filters and table names as GetInventoryAccountingReportOnAvgBPrice. The only
    ''' difference is that the opening price comes from dbo.getfifoprice instead of
    ''' dbo.getavgbprice.
    ''' </summary>
    Public Shared Function GetInventoryAccountingReportOnFIFOPrice(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal StoreCode As Integer, ByVal ItemCode As Integer, ByVal ShowMoves As Boolean, ByVal ShowStartBalances As Boolean) As DataSet
        Dim DS As New DataSet("D")
        Using Cn As New SqlConnection(GetConStr)
            Try
                If ShowStartBalances Then
                    Dim DT1 As New DataTable("items")
                    ' As in the average-price version, the price function gets null when the store
                    ' is 0, while the stock function gets 0 itself.
                    Using Cmd As New SqlCommand("select items.serial,dbo.GetStockat(items.serial," & StoreCode & ",@startx-1) as startb,dbo.getfifoprice(items.serial,@startx-1," & IIf(StoreCode = 0, "null", StoreCode) & ") as price from items where items.itemtype=" & SystemEnums.ItemType.StandardItem & " and serial in (select itemcode from itemmoves where movedate<=@endx" & IIf(StoreCode = 0, "", " and store=" & StoreCode) & ")" & IIf(ItemCode = 0, "", " and items.serial=" & ItemCode), Cn)
                        Cmd.CommandTimeout *= 10
                        With Cmd.Parameters
                            .AddWithValue("@startx", FromDate)
                            .AddWithValue("@endx", ToDate)
                        End With
                        Using da As New SqlDataAdapter(Cmd)
                            da.Fill(DT1)
                            DS.Tables.Add(DT1)
                        End Using
                    End Using
                End If
                If ShowMoves Then
                    Dim DT2 As New DataTable("moves")
                    ' Both date bounds are written into the SQL as integers, and between includes
                    ' both ends, so moves dated FromDate and ToDate both appear.
                    Using Cmd As New SqlCommand("select im.movedate,im.itemcode,im.qtyin,im.qtyout,im.price,d.doctype,d.code,d.sidecode from (itemmoves im inner join documents d on d.serial=im.document) inner join items on im.itemcode=items.serial where im.qtyin<>im.qtyout and items.itemtype=" & SystemEnums.ItemType.StandardItem & " and im.movedate between " & FromDate & " and " & ToDate & IIf(ItemCode = 0, "", " and im.itemcode=" & ItemCode) & IIf(StoreCode = 0, "", " and im.store=" & StoreCode) & " order by im.movedate,dbo.GetDocumentMoveOrder(d.doctype,d.serial),im.qtyout,d.serial", Cn)
                        Cmd.CommandTimeout *= 10
                        Using da As New SqlDataAdapter(Cmd)
                            da.Fill(DT2)
                            DS.Tables.Add(DT2)
                        End Using
                    End Using
                End If
            Catch ex As Exception
                LogError(ex.ToString & ": ReportsDB.GetInventoryAccountingReportOnFIFOPrice")
                Return Nothing
            End Try
        End Using
        Return DS
    End Function
    ''' <summary>
    ''' Runs stored procedure getfifodetails for one item and store up to MoveDate and returns its
    ''' first result set as table "d", or Nothing on error. Returning from inside the Using blocks
    ''' still disposes the adapter, command and connection.
    ''' </summary>
    Public Shared Function GetItemFifoDetailsOnDate(ByVal Itemcode As Integer, ByVal StoreCode As Integer, ByVal MoveDate As Integer) As DataTable
        Using Cn As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Using Cmd As New SqlCommand("getfifodetails", Cn) With {.CommandType = CommandType.StoredProcedure}
                    With Cmd.Parameters
                        .AddWithValue("@codex", Itemcode)
                        .AddWithValue("@storecode", StoreCode)
                        .AddWithValue("@tilldate", MoveDate)
                    End With
                    Using da As New SqlDataAdapter(Cmd)
                        Dim DT As New DataTable("d")
                        da.Fill(DT)
                        Return DT
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ reportsdb.GetItemFifoDetailsOnDate")
                Return Nothing
            End Try
        End Using
    End Function
    Public Shared Function GetShortageInventoryItemsReport(ByVal Supplier_ As Integer, ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal Group3_ As Integer, ByVal Group4_ As Integer, Optional ByVal SpecificStoreInventory_ As Integer = 0) As DataTable
        Using Cn As New SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")
                Dim SB As New StringBuilder("select serial,dbo.GetItemMinQtyPerStore(serial,@store) as minstock,dbo.GetItemReOrderQtyPerStore(serial,@store) as orderqty")
                With SB
                    If SpecificStoreInventory_ = 0 Then
                        .Append(",stock")
                    Else
                        .Append(",isnull((select SUM(qtyin-qtyout) from itemmoves im where im.itemcode=StockControl.serial and im.store=").Append(SpecificStoreInventory_).Append("),0) as stock")
                    End If
                    .Append(" from stockcontrol")
                    SB.Append(" where dbo.GetItemMinQtyPerStore(serial,@store)>0")
                    If SpecificStoreInventory_ = 0 Then
                        .Append(" and  stock<=dbo.GetItemMinQtyPerStore(serial,@store)")
                    Else
                        ' The store subquery is repeated here rather than reusing the stock alias,
                        ' because SQL Server does not allow a select-list alias in the where
                        ' clause of the same select.
                        .Append(" and isnull((select SUM(qtyin-qtyout) from itemmoves im where im.itemcode=StockControl.serial and im.store=").Append(SpecificStoreInventory_).Append("),0)").Append("<=dbo.GetItemMinQtyPerStore(serial,@store)")
                    End If
                    ' Each non-zero filter adds one AND condition on a stockcontrol column; zero
                    ' leaves that column unfiltered.
                    If Supplier_ <> 0 Then .Append(" and supplier=").Append(Supplier_)
                    If MainGroup_ <> 0 Then .Append(" and maingroup=").Append(MainGroup_)
                    If SubGroup_ <> 0 Then .Append(" and subgroup=").Append(SubGroup_)
                    If Group3_ <> 0 Then .Append(" and group3=").Append(Group3_)
                    If Group4_ <> 0 Then .Append(" and group4=").Append(Group4_)
                    Using da As New SqlDataAdapter(.ToString, Cn)
                        ' @store is bound even when it is 0, because every version of the built
                        ' query passes it to the per-store quantity functions.
                        da.SelectCommand.Parameters.AddWithValue("@store", SpecificStoreInventory_)
                        da.Fill(DT)
                    End Using
                    Return DT
                End With
            Catch ex As Exception
                LogError(ex.ToString & ":: @mc_shared.ReportsDB.GetShortageInventoryItemsReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Mirrors the shortage report against the maximum quantity, using a strict comparison: with
    ''' maxstock 50, stock 51 is listed and stock 50 is not. Items whose maximum is 0 or less are
    ''' never returned.
    ''' </summary>
    Public Shared Function GetSurPlusInventoryItemsReport(ByVal Supplier_ As Integer, ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal Group3_ As Integer, ByVal Group4_ As Integer, Optional ByVal SpecificStoreInventory_ As Integer = 0) As DataTable
        Using Cn As New SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")
                Dim SB As New StringBuilder("select serial,dbo.GetItemMaxQtyPerStore(serial,@store) as maxstock")
                With SB
                    If SpecificStoreInventory_ = 0 Then
                        .Append(",stock")
                    Else
                        .Append(",isnull((select SUM(qtyin-qtyout) from itemmoves im where im.itemcode=StockControl.serial and im.store=").Append(SpecificStoreInventory_).Append("),0) as stock")
                    End If
                    .Append(" from stockcontrol")
                    SB.Append(" where dbo.GetItemMaxQtyPerStore(serial,@store)>0")
                    If SpecificStoreInventory_ = 0 Then
                        .Append(" and  stock>dbo.GetItemMaxQtyPerStore(serial,@store)")
                    Else
                        .Append(" and isnull((select SUM(qtyin-qtyout) from itemmoves im where im.itemcode=StockControl.serial and im.store=").Append(SpecificStoreInventory_).Append("),0)").Append(">dbo.GetItemMaxQtyPerStore(serial,@store)")
                    End If

                    If Supplier_ <> 0 Then .Append(" and supplier=").Append(Supplier_)
                    If MainGroup_ <> 0 Then .Append(" and maingroup=").Append(MainGroup_)
                    If SubGroup_ <> 0 Then .Append(" and subgroup=").Append(SubGroup_)
                    If Group3_ <> 0 Then .Append(" and group3=").Append(Group3_)
                    If Group4_ <> 0 Then .Append(" and group4=").Append(Group4_)
                    Using da As New SqlDataAdapter(.ToString, Cn)
                        da.SelectCommand.Parameters.AddWithValue("@store", SpecificStoreInventory_)
                        da.Fill(DT)
                    End Using
                    Return DT
                End With
            Catch ex As Exception
                LogError(ex.ToString & ":: @mc_shared.ReportsDB.GetSurPlusInventoryItemsReport")
                Return Nothing
            End Try
        End Using
    End Function
    Public Shared Function GetNoMovementItemsReportDataTable(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Store As Integer, ByVal Supplier As Integer, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal UserBranchCode_ As Integer, ByVal OverRideConnectionString As String) As DataTable
        Dim DT As New DataTable("d")
        Using Cn As New SqlConnection(OverRideConnectionString)
            Try
                ' When UserBranchCode_ is positive, only items whose branch is -1 or the user's
                ' branch are kept. The matching parameter is added only in that case, which is
                ' also the only case where the SQL names it.
                Using Cmd As New SqlCommand("Select items.serial,dbo.GetStockat(items.serial,@store,@startx) as stock,(select max(movedate) from itemmoves where store=@store and itemmoves.itemcode=items.serial and movedate<@startx) as lastdate from items where items.serial not in (select itemcode from itemmoves where movedate between @startx and @endx and store=@store) and dbo.GetStockat(items.serial,@store,@startx)>0" & IIf(Supplier > 0, " and items.supplier=" & Supplier, "") & IIf(MainGroup > 0, " and items.maingroup=" & MainGroup, "") & IIf(SubGroup > 0, " and items.subgroup=" & SubGroup, "") & IIf(UserBranchCode_ > 0, " and items.branch in (-1,@UserbranchCode)", ""), Cn)
                    With Cmd.Parameters
                        .AddWithValue("@store", Store)
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If UserBranchCode_ > 0 Then .AddWithValue("@UserbranchCode", UserBranchCode_)
                    End With
                    Using da As New SqlDataAdapter(Cmd)
                        da.Fill(DT)
                    End Using
                End Using
            Catch ex As Exception
                ' Logging is skipped under the web environment, so there the "err" table name is
                ' the only sign of the failure.
                If Not WebAccess.Working_Under_WebEnvironment Then LogError(ex.ToString & " :: Source: ReportsDB.GetNoMovementItemsReportDataTable")
                DT.TableName = "err"
            End Try
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Returns every move with a non-zero net quantity in the inclusive date range, ordered by date
    ''' and then move serial. It can be narrowed by store, main group, subgroup, item supplier and
    ''' tree group. On error the table comes back with TableName "err".
    ''' </summary>
    Public Shared Function GetDetailedItemTransReportOverStore(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Store As Integer, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal ItemSupplier As Integer, ByVal TreeGroup As Integer) As DataTable
        Dim DT As New DataTable("d")
        Using Cn As New SqlConnection(GetConStr)
            Try
                ' For a tree group, its treetext is first read into @treetext. Items are then kept
                ' when their tree group's treetext starts with that value, so with treetext
                ' '01-03' both '01-03' and '01-03-07' match.
                Using Cmd As New SqlCommand(IIf(TreeGroup > 0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;", "") & "select im.movedate,im.itemcode,im.price,im.qtyin,im.qtyout,im.movetext,im.serial from itemmoves im inner join items i on i.serial=im.itemcode where im.qtyin<>im.qtyout and im.movedate between @startx and @endx" & IIf(Store > 0, " and im.store=@store", "") & IIf(MainGroup > 0, " and i.maingroup=@maingroup", "") & IIf(SubGroup > 0, " and i.subgroup=@SubGroup", "") & IIf(ItemSupplier > 0, " and i.supplier=@supplier", "") & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") & " order by im.movedate,im.serial", Cn)
                    ' Each optional parameter is added only alongside the condition that names it,
                    ' keeping the parameter list in step with the SQL text.
                    With Cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If Store <> 0 Then .AddWithValue("@store", Store)
                        If TreeGroup <> 0 Then .AddWithValue("@treegroup", TreeGroup)
                        If MainGroup <> 0 Then .AddWithValue("@maingroup", MainGroup)
                        If SubGroup <> 0 Then .AddWithValue("@subgroup", SubGroup)
                        If ItemSupplier <> 0 Then .AddWithValue("@supplier", ItemSupplier)
                    End With
                    Using da As New SqlDataAdapter(Cmd)
                        da.Fill(DT)
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " ::Source: ReportsDB.GetDetailedItemTransReportOverStore")
                DT.TableName = "err"
            End Try
        End Using
        Return DT
    End Function

End Class
