' Builds and runs SQL Server queries for several reports: per-item sales totals, filtered item
' serial lists, one item's movement totals by side code, items and packs whose prices changed,
' each item's latest movement date for two document types, and checks held in a safe or under
' collection in a bank. Each shared function adds a WHERE condition only for filter arguments that
' are nonzero or flags that are set, then fills and returns a DataTable. The functions share only
' the connection string from GetConStr, UserBranchCode and LogError. On an exception most of them
' log and return Nothing, while the two check functions return their table renamed "err".
Imports System.Data.SqlClient
Imports System.Text
Partial Public Class ReportsDB
    ''' <summary>
    ''' Sums, per item code, the quantity sold (qtyout) and the quantity returned (qtyin), each with
    ''' its price-weighted amount. Only movements dated FromDate to ToDate from sales invoice, sales
    ''' return and inner sales documents are counted. For example, moves of 3 out at 10 and 2 out at
    ''' 12 give qty 5 and amount 54.
    ''' </summary>
    Public Shared Function GetNetItemsTotalSalesReport(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal Store As Integer, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal TreeGroup As Integer, ByVal ItemSupplier As Integer, ByVal Group3 As Integer, ByVal Group4 As Integer, Optional ByVal GroupByC1C2_ As Boolean = False) As DataTable
        Dim thedatatable As New DataTable("d")
        Using thesqlconn As New SqlConnection(GetConStr)
            Try
                Dim collectField As String = ""
                ' The same text is appended to both the select list and the group by. Without it
                ' in the group by, SQL Server would reject the extra columns, and with it an item
                ' can return one row per c1/c2 pair.
                If GroupByC1C2_ = True Then
                    collectField = ",im.c1,im.c2"
                End If

                ' With a tree group, the batch first reads that group's treetext into @treetext.
                ' It then keeps items whose tree group's text starts with it, so groups whose text
                ' extends the chosen one are included too.
                Using thesqlcmd As New SqlCommand("" & IIf(TreeGroup > 0, "declare @treetext nvarchar(200);" & "select @treetext=treetext from treegroups where serial=@treegroup;", "") _
                                                  & "select sum(im.qtyout) as qty,sum(im.price*im.qtyout) as amount,sum(im.qtyin) as returnqty,sum(im.price*im.qtyin) as returnamount,im.itemcode" & collectField & " from (itemmoves im inner join items i on i.serial=im.itemcode) inner join documents d on d.serial=im.document where im.movedate between @startx and @endx and d.doctype in (" & EnumDocTypes.Sales_Invoice & "," & EnumDocTypes.Sales_Return & "," & EnumDocTypes.Inner_Sales & ")" & IIf(Store > 0, " and im.store=@store", "") & IIf(MainGroup > 0, " and i.maingroup=@maingroup", "") & IIf(SubGroup > 0, " and i.subgroup=@subgroup", "") _
                                                  & IIf(ItemSupplier > 0, " and i.supplier=@supplier", "") & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") & IIf(Group3 <> 0, " and i.group3=@group3", "") & IIf(Group4 <> 0, " and i.group4=@group4", "") & " group by im.itemcode" & collectField, thesqlconn)
                    With thesqlcmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        ' Only @startx and @endx are always added; every other parameter is added
                        ' under the same nonzero test that guards its filter.
                        If Store <> 0 Then .AddWithValue("@store", Store)
                        If TreeGroup <> 0 Then .AddWithValue("@treegroup", TreeGroup)
                        If MainGroup <> 0 Then .AddWithValue("@maingroup", MainGroup)
                        If SubGroup <> 0 Then .AddWithValue("@subgroup", SubGroup)
                        If ItemSupplier <> 0 Then .AddWithValue("@supplier", ItemSupplier)
                        If Group3 <> 0 Then .AddWithValue("@group3", Group3)
                        If Group4 <> 0 Then .AddWithValue("@group4", Group4)
                    End With
                    Using thesqlad As New SqlDataAdapter(thesqlcmd)
                        thesqlad.Fill(thedatatable)
                    End Using
                End Using
            Catch ex As Exception
                ' The table is set to Nothing, so the caller never gets partial results and has to
                ' test for Nothing.
                LogError(ex.ToString & " ::ReportsDB.GetNetItemsTotalSalesReport")
                thedatatable = Nothing
            End Try
        End Using
        Return thedatatable
    End Function
    ''' <summary>
    ''' Lists the serials of items with status 1 whose itemtype is not Service. Each filter argument
    ''' defaults to 0, which means no filter, so a call with no arguments returns every such item.
    ''' </summary>
    Public Shared Function GetItemsSerialsListDataTable(Optional ByVal MainGroup As Integer = 0, Optional ByVal SubGroup As Integer = 0, Optional ByVal Group3 As Integer = 0, Optional ByVal Group4 As Integer = 0, Optional ByVal TreeGroup As Integer = 0, Optional ByVal Supplier As Integer = 0) As DataTable
        Try
            Dim TheResult As New DataTable("d")
            Using thesqlconn As New SqlConnection(GetConStr)
                ' The tree group filter uses the same prefix match on treetext as the sales
                ' report, and needs the @treegroup parameter added below.
                Using thesqlcmd As New SqlCommand("" & _
                                                  IIf(TreeGroup > 0, "declare @treetext nvarchar(200); " & _
                                                  "select @treetext=treetext from treegroups where serial=@treegroup;", "") & _
                  "select i.serial from items as i where i.status=1 and i.itemtype <> " & ItemType.Service & IIf(MainGroup = 0, "", " and i.maingroup=@maingroup") & IIf(SubGroup = 0, "", " and i.subgroup=@subgroup") & IIf(Group3 = 0, "", " and i.group3=@group3") & IIf(Group4 = 0, "", " and i.group4=@group4") & IIf(TreeGroup = 0, "", "") & IIf(Supplier = 0, "", " and i.supplier=@supplier") & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", ""), thesqlconn)
                    With thesqlcmd.Parameters
                        If MainGroup <> 0 Then .AddWithValue("@maingroup", MainGroup)
                        If SubGroup <> 0 Then .AddWithValue("@subgroup", SubGroup)
                        If Group3 <> 0 Then .AddWithValue("@group3", Group3)
                        If Group4 <> 0 Then .AddWithValue("@group4", Group4)
                        If Supplier <> 0 Then .AddWithValue("@supplier", Supplier)
                        If TreeGroup <> 0 Then .AddWithValue("@treegroup", TreeGroup)
                    End With
                    Using thesqlad As New SqlDataAdapter(thesqlcmd)
                        thesqlad.Fill(TheResult)
                    End Using
                End Using
            End Using
            TheResult.AcceptChanges()
            Return TheResult
        Catch ex As Exception
            LogError(ex.ToString & " :: @ ReportsDB.GetItemsSerialsReport")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Totals one item's movements from itemtransview, grouped by side code. Each sum column is
    ''' selected only when its Show flag is set, so with all four flags False only sidecode comes
    ''' back. An empty _DocTypes list means any document type. If _DocTypes is Nothing, the Count
    ''' call throws inside the Try and the function returns Nothing.
    ''' </summary>
    Public Shared Function GetTotalItemMovesValuesOverSideCodes_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _ItemCode As Integer, ByVal _DocTypes As List(Of Integer), ByVal _ShowQtyIn As Boolean, ByVal _ShowQtyOut As Boolean, ByVal _ShowinTotalValue As Boolean, ByVal _ShowOutTotalValue As Boolean, ByVal _ShowQtyInEqualQtyOutMoves As Boolean) As DataTable
        Using thesqlconn As New SqlConnection(GetConStr)
            Try
                Dim TheDataTable As New DataTable("d")
                ' The doc type values are written straight into the IN list by
                ' GetSqlStringFromListOfObjects, while the item code and dates are passed as
                ' parameters.
                Using thesqlcmd As New SqlCommand("select sidecode" _
                    & IIf(_ShowQtyIn, ",sum(qtyin) as qtyin", "") _
                    & IIf(_ShowQtyOut, ",sum(qtyout) as qtyout", "") _
                    & IIf(_ShowinTotalValue, ",sum(qtyin*price) as totalin", "") _
                    & IIf(_ShowOutTotalValue, ",sum(qtyout*price) as totalout", "") _
                    & " from itemtransview where itemcode=@itemcode" & IIf(_DocTypes.Count > 0, " and doctype in (" & GetSqlStringFromListOfObjects(_DocTypes) & ")", "") & " and movedate between @startx and @endx" & _
                    IIf(_ShowQtyInEqualQtyOutMoves, "", " and qtyin<>qtyout") & " group by sidecode", thesqlconn)
                    With thesqlcmd.Parameters
                        .AddWithValue("@itemcode", _ItemCode)
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Using thesqlad As New SqlDataAdapter(thesqlcmd)
                        thesqlad.Fill(TheDataTable)
                    End Using
                End Using
                Return TheDataTable

            Catch ex As Exception
                LogError(ex.ToString & " :: @@MC_Shared.Reportsdb.GetItemTotalSalesOverClients_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Collects items whose lastupdate falls in the range, then packs whose lastupdate falls in the
    ''' range, into one table. Name, code and part number are then filled from ItemsCache_, and pack
    ''' rows get a longer descriptive name.
    ''' </summary>
    Public Shared Function GetItemsPricesChangedReport_DataTable(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, ByVal Supplier_ As Integer, ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal ItemsCache_ As DataTable) As DataTable
        Dim result As New DataTable("D")
        ' The first query has no pack column, so item rows keep the default 0 here. The loop below
        ' uses that 0 to tell them apart from pack rows.
        result.Columns.Add("packID", GetType(Integer)).DefaultValue = 0
        Try
            ' The item query compares dbo.gdatex(lastupdate) with the range, whereas the pack
            ' query compares ip.lastupdate directly. The supplier and group filters are appended
            ' as integer text, not as parameters.
            Dim SqlStr As New StringBuilder("select serial,buyprice,sellprice from items where dbo.gdatex(items.lastupdate) between @startx and @endx")
            With SqlStr
                If Not Supplier_ = 0 Then
                    .Append(" and supplier=").Append(Supplier_)
                End If
                If Not MainGroup_ = 0 Then
                    .Append(" and maingroup=").Append(MainGroup_)
                End If
                If Not SubGroup_ = 0 Then
                    .Append(" and subgroup=").Append(SubGroup_)
                End If
            End With

            Using thedataadapter As New SqlDataAdapter(SqlStr.ToString, GetConStr)
                With thedataadapter.SelectCommand.Parameters
                    .AddWithValue("@startx", FromDate_)
                    .AddWithValue("@endx", ToDate_)
                End With
                thedataadapter.Fill(result)
            End Using
            ' Filling the same table again adds the pack rows after the item rows. The query
            ' aliases ip.itemcode as serial, so each pack row carries its parent item's serial.
            SqlStr = New StringBuilder("select ip.serial as PackId,ip.name as packname,ip.itemcode as serial,ip.buyprice,ip.sellprice,ip.packsize from ItemPacks ip inner join items i on i.serial=ip.itemcode where ip.lastupdate between @fromx and @tox")
            With SqlStr
                If Not Supplier_ = 0 Then
                    .Append(" and i.supplier=").Append(Supplier_)
                End If
                If Not MainGroup_ = 0 Then
                    .Append(" and i.maingroup=").Append(MainGroup_)
                End If
                If Not SubGroup_ = 0 Then
                    .Append(" and i.subgroup=").Append(SubGroup_)
                End If
            End With
            Using thedataadapter As New SqlDataAdapter(SqlStr.ToString, GetConStr)
                With thedataadapter.SelectCommand.Parameters
                    .AddWithValue("@fromx", FromDate_)
                    .AddWithValue("@tox", ToDate_)
                End With
                thedataadapter.Fill(result)
            End Using
            ' These columns are added only after both fills, so their values come from the cache
            ' lookups below and not from either query.
            With result.Columns
                .Add("name", GetType(String))
                .Add("partno", GetType(String))
                .Add("code", GetType(String))
            End With

            For Each adr As DataRow In result.Rows
                ' Lookups go by the row's serial, so a pack row gets its parent item's name, code
                ' and part number before its name is extended.
                adr("name") = GetDataBySerial(CInt(adr("serial")), ItemsCache_, "name")
                adr("code") = GetDataBySerial(CInt(adr("serial")), ItemsCache_, "code")
                adr("partno") = GetDataBySerial(CInt(adr("serial")), ItemsCache_, "partno")
                ' Rows with a null or zero pack id keep the plain item name. For example, item
                ' "Cola" with pack "Box" of size 6 becomes "Cola | Box | " plus the translated
                ' Pack label and " 6.00".
                If Not IsDBNull(adr("packid")) Then
                    If adr("packid") > 0 Then
                        adr("name") = adr("name") & " | " & adr("packname") & " | " & MC_SharedTranslation.MC_Translation.Items_Fields.Pack & _
                        " " & CDec(adr("packsize")).ToString("0.00")
                    End If
                End If
            Next
            result.AcceptChanges()
            Return result
        Catch ex As Exception
            LogError(ex.ToString & " ::@ReportsDB.GetItemsPricesChangedReport_DataTable")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Returns each item's latest movedate from documents of type 2 or 7, optionally per c1/c2
    ''' pair, narrowed by each nonzero supplier or group filter. No date range is applied.
    ''' </summary>
    Public Shared Function GetItemsLastPurchaseDate_DataTable(ByVal ItemSupplier_ As Integer, ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal Group3_ As Integer, ByVal Group4_ As Integer, ByVal GroupByC1C2_ As Boolean) As DataTable
        Dim collectField As String = ""
        If GroupByC1C2_ = True Then
            collectField = ",im.c1,im.c2"
        End If
        Dim SqlStr As New StringBuilder("select im.itemcode, MAX(im.movedate) as lastPdate")
        With SqlStr
            .Append(collectField).Append(" from (documents d inner join itemmoves im on im.document=d.serial) inner join items i on i.serial=im.itemcode")
            ' The two document types are fixed numbers in the text, unlike the sales report, which
            ' uses EnumDocTypes members.
            .Append(" where d.doctype in (").Append(2).Append(",").Append(7).Append(")")
            If Not ItemSupplier_ = 0 Then
                .Append(" and i.supplier=").Append(ItemSupplier_)
            End If
            If Not MainGroup_ = 0 Then
                .Append(" and i.maingroup=").Append(MainGroup_)
            End If
            If Not SubGroup_ = 0 Then
                .Append(" and i.subgroup=").Append(SubGroup_)
            End If
            If Not Group3_ = 0 Then
                .Append(" and i.group3=").Append(Group3_)
            End If
            If Not Group4_ = 0 Then
                .Append(" and i.group4=").Append(Group4_)
            End If
            .Append(" group by im.itemcode").Append(collectField)
        End With
        Using thesqlconn As New SqlConnection(GetConStr)
            Try
                ' Fill opens the closed connection for the query and closes it again afterwards.
                ' Returning from inside the Using blocks still disposes the adapter and the
                ' connection.
                Using thesqlad As New SqlDataAdapter(SqlStr.ToString, thesqlconn)
                    Dim result As New DataTable("D")
                    thesqlad.Fill(result)
                    Return result
                End Using
            Catch ex As Exception
                LogError(ex.ToString & ":: @ReportsDB.GetItemsLastPurchaseDate_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Lists receivable checks whose status is in safe, ordered by pay date. Safe &gt; 0 limits the
    ''' list to one safe. A nonzero UserBranchCode limits it to safes of that branch or branch -1.
    ''' The pay date range applies only when the filter is Enabled, and the coin filter only when
    ''' ShowCoin is set.
    ''' </summary>
    Public Shared Function GetChecksRecInSafeDataTable(ByVal Safe As Integer, ByVal PayDateFilter As DataStructures.ObjDateFilter, ByVal ShowCoin As Boolean, ByVal CoinCode As Integer, Optional ByVal ShowCurrentLinkedSafeColumn_ As Boolean = False) As DataTable
        Dim TheDataTable As New DataTable("d")
        Using thesqlconn As New SqlConnection(GetConStr)
            Try
                ' All filter values, including the dates from PayDateFilter, are concatenated into
                ' the SQL text. The safe column is selected only on request.
                Using thesqladapt As New SqlDataAdapter("select serial,bankname,person,manualno,paydate,amount,coin,coinrate" & IIf(ShowCurrentLinkedSafeColumn_, ",safe", "") & " from [checks] where checktype=" & EnumCheckType.Recievable & " and status=" & EnumCheckStatus.In_safe & IIf(Safe > 0, " and safe=" & Safe, "") & IIf(Not UserBranchCode = 0, " and safe in (select serial from safes where branch in (-1," & UserBranchCode & "))", "") & _
                                                        IIf(PayDateFilter.Enabled, " and paydate between " & PayDateFilter.FromDate & " and " & PayDateFilter.ToDate, "") & IIf(ShowCoin, " and coin=" & CoinCode, "") & _
                                                        " order by paydate", thesqlconn)
                    thesqladapt.Fill(TheDataTable)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                ' The table is returned either way, empty or with whatever rows were filled, so
                ' callers detect failure by the "err" name rather than by Nothing.
                TheDataTable.TableName = "err"
            End Try
        End Using
        Return TheDataTable
    End Function
    ''' <summary>
    ''' Works like the in-safe list, but for checks under collection in a bank, and the check type
    ''' is passed in instead of fixed to receivable. The optional extra column is bank.
    ''' </summary>
    Public Shared Function GetChecksRecUnderCollectionInBankDataTable(ByVal Bank As Integer, ByVal PayDateFilter As DataStructures.ObjDateFilter, ByVal ShowCoin As Boolean, ByVal CoinCode As Integer, ByVal CheckType As EnumCheckType, Optional ByVal _ShowLinkedBankAccount As Boolean = False) As DataTable
        Dim TheDataTable As New DataTable("d")
        Using thesqlconn As New SqlConnection(GetConStr)
            Try
                ' The currency filter applies only when ShowCoin is True. Without a bank, only
                ' banks with status 1 are searched, and a user branch further limits banks to that
                ' branch or -1.
                Using thesqladapt As New SqlDataAdapter("select serial,bankname,person,manualno,paydate,amount,coin,coinrate" & IIf(_ShowLinkedBankAccount, ",bank", "") & " from [checks] where checktype=" & CheckType & " and status=" & EnumCheckStatus.Under_Collection_in_Bank & IIf(Bank > 0, " and bank=" & Bank, " and bank in (select serial from banks where status=" & 1 & ")") & _
                                                        IIf(PayDateFilter.Enabled, " and paydate between " & PayDateFilter.FromDate & " and " & PayDateFilter.ToDate, "") & IIf(ShowCoin, " and coin=" & CoinCode, "") & IIf(Not UserBranchCode = 0, " and bank in (select serial from banks where branch in (-1," & UserBranchCode & "))", "") & " order by paydate", thesqlconn)
                    thesqladapt.Fill(TheDataTable)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                ' As with the in-safe list, failure is signalled by the "err" table name, not by
                ' returning Nothing.
                TheDataTable.TableName = "err"
            End Try
        End Using
        Return TheDataTable
    End Function
End Class
