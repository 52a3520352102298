' Builds report DataTables from the SQL Server database: a bank account statement with an opening
' balance, loan and drawer balances, items sharing a part number, one item's stock and value
' across stores, item price lists and net purchase totals per item. Each shared method opens its
' own connection from GetConStr, except where a caller passes a non-blank override string, and
' builds the SQL from its arguments. It then fills a fresh table and returns it. On any exception
' the method logs the text through LogError and returns Nothing, except the stock-evaluation
' report, which returns an empty table named "err". The methods share no state and can be called
' in any order.
Imports System.Data.SqlClient
Imports System.Data.DataTable
Imports SoftexEngine.OptionalParameters
Imports System.DateTime
Imports System.Web.HttpServerUtility
Imports Telerik.WinControls.UI
Imports MC_Shared.SystemEnums
Imports SoftexEngine
Imports MC_Shared.SharedFunctions
Imports System.Web.UI.WebControls
Imports MC_Shared.SystemStructures
Imports PubClass = MC_Shared.SystemPublicClass
Partial Public Class ReportsDB


    ''' <summary>
    ''' Returns the statement for one bank between two integer dates. With _Coin enabled it returns
    ''' that currency's moves with columns converted by each row's rate; otherwise it returns the
    ''' moves of every currency as stored. Both paths add a prior-period balance row when the
    ''' balance before _FromDate is non-zero.
    ''' </summary>
    Public Shared Function GetBankAccountStatment(ByVal _Bank As Integer, _
                                      ByVal _FromDate As Integer, _
                                      ByVal _ToDate As Integer, _
                                      ByVal _Coin As OptionalInteger) _
                                  As DataTable


        ' The Using disposes the connection on every exit, including the early Return in the
        ' currency branch and the Catch path.
        Using DBConn As New SqlConnection(GetConStr)
            Try

                Dim DT As New DataTable("D")
                If _Coin.Enabled = True Then
                    Dim _prevBalance As Decimal
                    Dim _prevBalance_Coin As Decimal
                    Dim _CoinRate As Decimal
                    DBConn.Open()
                    ' One query gives the balance before _FromDate twice: summed as stored, and
                    ' summed after dividing each move by its own coinrate.
                    Using cmd As New SqlClient.SqlCommand("select isnull(SUM(qtyin-qtyout),0) as prevbalance,isnull(SUM((qtyin/coinrate)-(qtyout/coinrate)),0) as prevbalance_coin from bankmoves where movedate<@fromdate and coin=@coin and bank=@Bank", DBConn)
                        With cmd.Parameters
                            .AddWithValue("@bank", _Bank)
                            .AddWithValue("@fromdate", _FromDate)
                            .AddWithValue("@coin", _Coin.Value)
                        End With
                        ' The reader must be closed before the same command is reused, because a
                        ' connection without multiple active result sets allows only one open
                        ' reader.
                        Dim _Reader As SqlDataReader = cmd.ExecuteReader
                        If _Reader.Read Then
                            _prevBalance = _Reader("prevbalance")
                            _prevBalance_Coin = _Reader("prevbalance_coin")
                            ' The rate for the opening row is the ratio of the two balances, e.g.
                            ' 1000 stored over 250 in the currency gives 4. With a zero currency
                            ' balance, _CoinRate stays 0.
                            If _prevBalance_Coin <> 0 Then _CoinRate = _prevBalance / _prevBalance_Coin
                        End If
                        _Reader.Close()
                        _Reader = Nothing

                        ' The command keeps @bank, @fromdate and @coin from the first query, so
                        ' only @todate is added. SQL Server matches the "@Bank" and "@bank" names
                        ' without regard to case.
                        cmd.CommandText = "select serial,movedate,movetext,qtyin as debit,qtyout as credit,coinrate from bankmoves where bank=@bank and movedate between @fromdate and @todate and coin=@coin order by movedate,serial"
                        With cmd.Parameters
                            .AddWithValue("@todate", _ToDate)
                        End With

                        Using da As New SqlDataAdapter(cmd)
                            da.Fill(DT)
                            With DT.Columns
                                ' These columns are added after the Fill, so the query does not
                                ' supply them; the loop below computes them from each row's own
                                ' rate.
                                .Add("coindebit", GetType(Decimal))
                                .Add("coincredit", GetType(Decimal))
                            End With
                            For Each DR As DataRow In DT.Rows
                                ' e.g. a debit of 400 at a coinrate of 4 gives a coindebit of 100.
                                DR("coindebit") = DR("debit") / DR("coinrate")
                                DR("coincredit") = DR("credit") / DR("coinrate")

                            Next
                            ' AcceptChanges marks the computed values as unchanged, so the
                            ' returned table carries no pending edits.
                            DT.AcceptChanges()
                        End Using
                        ' The opening row has no movedate or serial. Ascending DataView sorts
                        ' place DBNull ahead of values, so this row, though added last to Rows,
                        ' appears first in DefaultView.
                        If _prevBalance <> 0 Then
                            Dim DR As DataRow = DT.NewRow
                            With DR
                                .Item("debit") = _prevBalance
                                .Item("coindebit") = _prevBalance_Coin
                                ' Arabic caption shown for the prior-period balance row.
                                .Item("movetext") = "رصـيــد فتــره سابقـــة"
                                .Item("credit") = 0
                                .Item("coincredit") = 0
                                .Item("coinrate") = _CoinRate
                            End With
                            DT.Rows.Add(DR)
                            DT.AcceptChanges()

                        End If
                        DT.DefaultView.Sort = "movedate,serial"
                    End Using

                    DBConn.Close()

                    Return DT
                End If

                ' In this branch no currency filter is applied, so the opening balance sums qtyin
                ' minus qtyout over every currency of the bank.
                DBConn.Open()
                Using cmd As New SqlClient.SqlCommand("select isnull(sum(qtyin-qtyout),0) from bankmoves where bank=@bank and movedate<@fromdate", DBConn)
                    With cmd.Parameters
                        .AddWithValue("@bank", _Bank)
                        .AddWithValue("@fromdate", _FromDate)
                    End With
                    ' isnull in the query makes the scalar 0 when there are no earlier moves, so
                    ' the conversion to Decimal always has a number.
                    Dim _PrevBalance As Decimal = cmd.ExecuteScalar
                    cmd.CommandText = "select serial,movedate,movetext,qtyin,qtyout,coin,coinrate from bankmoves where bank=@bank and movedate between @fromdate and @todate order by movedate,serial"
                    With cmd.Parameters
                        .AddWithValue("@todate", _ToDate)
                    End With

                    Using da As New SqlDataAdapter(cmd)

                        da.Fill(DT)

                    End Using
                    'Add accountbalance row at the end
                    If _PrevBalance <> 0 Then
                        Dim DR As DataRow = DT.NewRow
                        With DR
                            ' The opening balance goes into qtyin even when negative, with coin 0
                            ' and rate 1, so a caller that multiplies by rate leaves it as is.
                            .Item("qtyin") = _PrevBalance
                            .Item("movetext") = "رصـيــد فتــره سابقـــة"
                            .Item("qtyout") = 0
                            .Item("coin") = 0
                            .Item("coinrate") = 1

                        End With
                        DT.Rows.Add(DR)
                        DT.AcceptChanges()
                    End If

                    ' Only DefaultView is sorted; iterating DT.Rows still shows the opening row
                    ' last.
                    DT.DefaultView.Sort = "movedate,serial"
                End Using


                DBConn.Close()

                Return DT


            Catch EX As Exception
                ' Callers get Nothing on any failure and must check for it before binding.
                Dim strError As String = Ex.ToString & " :: @ReportsDB.GetBankAccountStatment"
                LogError(strError)
                Return Nothing
            End Try
        End Using

    End Function


    ''' <summary>
    ''' Sums loan minus payment per loan, over loans whose status is 1. With _tillDate enabled, only
    ''' moves on or before that integer date are counted; otherwise all moves are. Loans without any
    ''' move are absent because of the inner join.
    ''' </summary>
    Public Shared Function GetLoansBalancesReport(ByVal _tillDate As OptionalInteger) As DataTable
        Using DBConn As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")
                Dim strSQl As String = "Select loans.serial,sum(loanmoves.loan-loanmoves.payment) as balance from loanmoves inner join loans on loans.serial=loanmoves.loancode where loans.status=1" & IIf(_tillDate.Enabled = True, " and loanmoves.movedate<=" & _tillDate.Value, "") & " group by loans.serial"
                Using cmd As New SqlClient.SqlCommand(strSQl, DBConn)

                    ' The connection is never opened here; Fill opens a closed connection and
                    ' closes it again after reading.
                    Dim da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(DT)
                    Return DT
                End Using

            Catch ex As Exception
                Dim strError As String = ex.ToString & " :: @Reportsdb.GetLoansBalancesReport"
                LogError(strError)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Same shape as the loans report: deposits minus withdrawals per drawer with status 1,
    ''' optionally up to and including _tillDate.
    ''' </summary>
    Public Shared Function GetDrawersBalancesReport(ByVal _tillDate As OptionalInteger) As DataTable
        Using DBConn As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")
                ' The cutoff is appended as a literal integer and is compared with <=, so moves
                ' dated exactly on _tillDate are included.
                Dim strSQl As String = "Select drawers.serial,sum(drawings.deposits-drawings.withdrawals) as balance from drawings inner join drawers on drawers.serial=drawings.drawer where drawers.status=1" & IIf(_tillDate.Enabled = True, " and drawings.movedate<=" & _tillDate.Value, "") & " group by drawers.serial"
                Using cmd As New SqlClient.SqlCommand(strSQl, DBConn)

                    Dim da As New SqlClient.SqlDataAdapter(cmd)
                    da.Fill(DT)
                    Return DT
                End Using

            Catch ex As Exception
                Dim strError As String = ex.ToString & " :: @Reportsdb.GetDrawersBalancesReport"
                LogError(strError)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the serials list of the items that has duplicated partnos.
    ''' </summary>
    Public Shared Function GetItemCodesWithDuplicatedPartno() As DataTable
        Using DBConn As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The subquery finds part numbers used by more than one item. The outer query
                ' returns every item holding one of them, so a pair of duplicates yields both
                ' serials. LEN ignores trailing spaces and is NULL for NULL, so blank, space-only
                ' and NULL part numbers never count.
                Using da As New SqlClient.SqlDataAdapter("select serial from items where partno in (select items.partno from items  where len(partno)>0 group by partno having count(*) > 1)", DBConn)
                    Dim DT As New DataTable("d")
                    da.Fill(DT)
                    Return DT
                End Using

            Catch ex As Exception
                Dim strError As String = ex.ToString
                LogError(strError)
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns the stock of this item in different stores
    ''' </summary>
    Public Shared Function GetOneItemInventoryReportOverStores(ByVal ItemCode As Integer, _
                                                              ByVal PackSize As Integer, _
                                                              ByVal BranchCode As Integer, Optional ByVal DBConnStr_Override_ As String = "") As DataTable

        ' A blank or whitespace-only override falls back to GetConStr.
        Using DBConn As New SqlClient.SqlConnection(IIf(DBConnStr_Override_.Trim.Length = 0, GetConStr, DBConnStr_Override_))
            Try
                ' BranchCode 0 lists the item's stock in stores of every branch; a positive code
                ' keeps only stores of that branch.
                Using cmd As New SqlClient.SqlCommand(IIf(BranchCode = 0, "SELECT itemsstocks.stock,itemsstocks.store,stores.name FROM ItemsStocks INNER JOIN dbo.stores ON dbo.ItemsStocks.store=dbo.stores.serial where itemcode=@serial", "SELECT itemsstocks.stock,itemsstocks.store,stores.name FROM ItemsStocks INNER JOIN dbo.stores ON dbo.ItemsStocks.store=dbo.stores.serial where itemcode=@serial and stores.branch=@branchcode"), DBConn)

                    With cmd.Parameters
                        .AddWithValue("@serial", ItemCode)
                        If BranchCode > 0 Then .AddWithValue("@branchcode", BranchCode)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)

                        Dim DT As New DataTable("d")
                        da.Fill(DT)
                        ' Stock is turned into packs, e.g. 24 units with PackSize 6 gives 4. A
                        ' zero or negative PackSize is treated as 1, which leaves stock unchanged.
                        If PackSize <> 1 Then
                            If PackSize <= 0 Then PackSize = 1
                            For Each _Row As DataRow In DT.Rows
                                _Row.Item("stock") /= PackSize
                            Next
                            DT.AcceptChanges()
                        End If
                        Return DT
                    End Using
                End Using

            Catch ex As Exception
                Dim ErrorStr As String = ex.ToString
                LogError(ErrorStr)
                Return Nothing
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Returns the stock of this item in different stores and the price of it also based on provided pricing policy
    ''' </summary>
    Public Shared Function GetOneItemInventoryEvalReportOverStores(ByVal ItemCode As Integer, _
                                                             ByVal PackSize As Integer, _
                                                             ByVal BranchCode As Integer, _
                                                             ByVal _PricePolicy As EnumStockPricingPolicy) As DataTable

        'Price policy can be AverageBuyPrice or Current Item buyPrice
        Using DBConn As New SqlClient.SqlConnection(GetConStr)
            ' The default price is the item's current buyprice, the same for every store row. Only
            ' the AVGPrice policy swaps in dbo.getavgbprice, evaluated per store; any other policy
            ' keeps buyprice.
            Dim Str As String = "(select buyprice from items where serial=@serial) as price"
            Select Case _PricePolicy
                Case EnumStockPricingPolicy.AVGPrice
                    Str = "dbo.getavgbprice(@serial,999999,itemsstocks.store) as price"
            End Select
            Try
                ' Same store query and branch rule as GetOneItemInventoryReportOverStores, with
                ' the chosen price expression as a fourth column.
                Using cmd As New SqlClient.SqlCommand(IIf(BranchCode = 0, "SELECT itemsstocks.stock,itemsstocks.store,stores.name," & str & " FROM ItemsStocks INNER JOIN dbo.stores ON dbo.ItemsStocks.store=dbo.stores.serial where itemcode=@serial", "SELECT itemsstocks.stock,itemsstocks.store,stores.name," & str & " FROM ItemsStocks INNER JOIN dbo.stores ON dbo.ItemsStocks.store=dbo.stores.serial where itemcode=@serial and stores.branch=@branchcode"), DBConn)

                    With cmd.Parameters
                        .AddWithValue("@serial", ItemCode)
                        If BranchCode > 0 Then .AddWithValue("@branchcode", BranchCode)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)

                        Dim DT As New DataTable("d")
                        da.Fill(DT)
                        If PackSize <> 1 Then
                            If PackSize <= 0 Then PackSize = 1
                            For Each _Row As DataRow In DT.Rows
                                _Row.Item("stock") /= PackSize
                                ' Price is scaled opposite to stock so that stock times price is
                                ' kept, e.g. 24 units at 2.5 become 4 packs at 15, both worth 60.
                                _Row.Item("price") *= PackSize
                            Next
                            DT.AcceptChanges()
                        End If
                        Return DT
                    End Using
                End Using

            Catch ex As Exception
                Dim ErrorStr As String = ex.ToString
                LogError(ErrorStr)
                ' Unlike the other methods, a failure returns an empty table named "err" with no
                ' columns, so callers should test the column or row count rather than Nothing.
                Return New DataTable("err")
            End Try
        End Using

    End Function


    ''' <summary>
    ''' returns the report of the item price with different price annotations
    ''' </summary>
    Public Shared Function GetItemsPriceReport(ByVal ShowBuyPrice As Boolean, _
                                               ByVal ShowAvgBuyPrice As Boolean, _
                                               ByVal ShowLastBuyPrice As Boolean, _
                                               ByVal ShowLastSellPrice As Boolean, _
                                               ByVal ShowSellPrice1 As Boolean, _
                                               ByVal ShowSellPrice2 As Boolean, _
                                               ByVal ShowSellPrice3 As Boolean, _
                                               ByVal ShowSellPrice4 As Boolean, _
                                               ByVal Supplier As Integer, _
                                               ByVal MainGroup As Integer, _
                                               ByVal SubGroup As Integer, _
                                                ByVal Status As EnumStatus, _
                                               ByVal OrderResultBy As EnumItemSortByField) As DataTable
        ' DT is declared outside the Try so that the success path returns it after the connection
        ' is disposed.
        Dim DT As New DataTable("d")
        Using DBConn As New SqlClient.SqlConnection(GetConStr)
            Try

                'Get the ordering field name
                Dim Today As Date = Date.Today
                ' Today's date passed through getdatex; the Integer result is embedded in the
                ' getlastbprice call below.
                Dim datex As Integer = getdatex(Today.Date)
                Dim OrderByField As String = "name"


                ' Any other enum value keeps the default "name" ordering.
                Select Case OrderResultBy
                    Case EnumItemSortByField.Code
                        OrderByField = "code"
                    Case EnumItemSortByField.Name
                        OrderByField = "name"
                    Case EnumItemSortByField.Partno
                        OrderByField = "partno"
                    Case EnumItemSortByField.Serial
                        OrderByField = "serial"
                End Select

                ' Average of the item's non-zero move prices for document types 2 and 7; isnull
                ' returns 0 when the item has none.
                Dim price_Str As String = ",isnull((select avg(ItemMoves_View.price) from ItemMoves_View where ItemMoves_View.itemcode=items.serial" & " and itemmoves_view.price<>0 and ItemMoves_View.doctype in(" & _
                                                     2 & "," & _
                                                      7 & ")),0)" & _
                                                      " as avgbuyprice"

                ' serial is always selected; each price column appears only when its flag is set,
                ' so the table's shape depends on the flags. Supplier and group filters apply only
                ' when greater than zero, and the status filter is dropped for EnumStatus.ShowAll.
                Using da As New SqlClient.SqlDataAdapter("select serial" & _
                                                         IIf(ShowBuyPrice = True, ",buyprice", "") & _
                                                         IIf(ShowAvgBuyPrice = True, price_Str, "") & _
                                                         IIf(ShowLastBuyPrice = True, ",dbo.getlastbprice(serial," & datex & ") as lastbuyprice", "") & _
                                                         IIf(ShowLastSellPrice = True, ",dbo.getlastsprice(serial) as lastsellprice", "") & _
                                                         IIf(ShowSellPrice1 = True, ",sellprice", "") & _
                                                         IIf(ShowSellPrice2 = True, ",sellprice2", "") & _
                                                         IIf(ShowSellPrice3 = True, ",sellprice3", "") & _
                                                         IIf(ShowSellPrice4 = True, ",sellprice4", "") & _
                                                         " from items where serial>0" & _
                                                         IIf(Supplier > 0, "and supplier=" & Supplier, "") & _
                                                         IIf(MainGroup > 0, " and maingroup=" & MainGroup, "") & _
                                                         IIf(SubGroup > 0, " and subgroup=" & SubGroup, "") & _
                                                         IIf(Status <> EnumStatus.ShowAll, "and status=" & Status, "") & _
                                                         "order by " & OrderByField, DBConn)

                    da.Fill(DT)

                End Using


            Catch ex As Exception
                Dim strError As String = ex.ToString
                LogError(strError)
                Return Nothing
            End Try
        End Using
        ' Reached only when Fill succeeded; the Catch returns Nothing instead.
        Return DT
    End Function



    ''' <summary>
    ''' Returns per item, for purchase invoices, purchase returns and inner purchases between
    ''' FromDate and ToDate inclusive, the quantity in with its amount and the quantity out with its
    ''' amount. For example, ins of 3 at 10 and 2 at 12 give qty 5 and amount 54.
    ''' </summary>
    Public Shared Function GetNetItemsTotalPurchasesReport(ByVal FromDate As Integer, _
                                              ByVal ToDate As Integer, _
                                              ByVal Store As Integer, _
                                              ByVal MainGroup As Integer, _
                                              ByVal SubGroup As Integer, _
                                              ByVal TreeGroup As Integer, _
                                           ByVal ItemSupplier As Integer, _
                                           ByVal Group3 As Integer, _
                                           ByVal Group4 As Integer, Optional ByVal GroupByC1C2_ As Boolean = False) As DataTable
        Dim DT As New DataTable("d")
        Using DBConn As New SqlConnection(GetConStr)
            Try
                Dim C1C2groupby As String = ""
                ' With GroupByC1C2_ set, im.c1 and im.c2 are added to both the select list and the
                ' GROUP BY, so an item yields one row per c1 and c2 pair.
                If GroupByC1C2_ = True Then C1C2groupby = ",im.c1,im.c2"
                ' For a tree group, the batch first reads that group's treetext into @treetext.
                ' The filter then keeps items whose group's treetext starts with it, covering the
                ' group and every group beneath it in the text hierarchy.
                Using cmd As New SqlCommand(
                    IIf(TreeGroup > 0, "declare @treetext nvarchar(200);select @treetext=treetext from treegroups where serial=@treegroup;", "") &
                    "select sum(im.qtyin) as qty,sum(im.price*im.qtyin) as amount,sum(im.qtyout) as returnqty,sum(im.price*im.qtyout) as returnamount,im.itemcode" & C1C2groupby &
                     " from (itemmoves im inner join items i on i.serial=im.itemcode) inner join documents d on d.serial=im.document where im.movedate between @startx and @endx and d.doctype in (" & EnumDocTypes.Purchase_Invoice & "," & EnumDocTypes.Purchase_Return & "," & EnumDocTypes.Inner_Purchases & ")" &
                    IIf(Store > 0, " and im.store=@store", "") &
                    IIf(MainGroup > 0, " and i.maingroup=@maingroup", "") &
                    IIf(SubGroup > 0, " and i.subgroup=@subgroup", "") &
                    IIf(ItemSupplier > 0, " and i.supplier=@supplier", "") &
                    IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") &
                    IIf(Group3 <> 0, " and i.group3=@group3", "") &
                    IIf(Group4 <> 0, " and i.group4=@group4", "") &
                    " group by im.itemcode" & C1C2groupby, DBConn)

                    ' Each parameter is added only when its filter is used, so the SQL never
                    ' references an argument that was not supplied for a zero filter.
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If Store <> 0 Then
                            .AddWithValue("@store", Store)
                        End If
                        If TreeGroup <> 0 Then
                            .AddWithValue("@treegroup", TreeGroup)
                        End If

                        If MainGroup <> 0 Then
                            .AddWithValue("@maingroup", MainGroup)
                        End If
                        If SubGroup <> 0 Then
                            .AddWithValue("@subgroup", SubGroup)
                        End If

                        If ItemSupplier <> 0 Then
                            .AddWithValue("@supplier", ItemSupplier)
                        End If

                        If Group3 <> 0 Then .AddWithValue("@group3", Group3)
                        If Group4 <> 0 Then .AddWithValue("@group4", Group4)

                    End With

                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(DT)
                        Return DT
                    End Using

                End Using
            Catch ex As Exception
                ' The log tag names GetNetItemsSalesReport, so log searches for this method must
                ' use that name.
                Dim errStr As String = ex.ToString & " ::ReportsDB.GetNetItemsSalesReport"
                LogError(errStr)
                Return Nothing

            End Try
        End Using
    End Function

End Class
