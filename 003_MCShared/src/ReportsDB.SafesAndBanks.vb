' Builds report DataTables of safe and bank balances from the safemoves and bankmoves tables. Each
' method opens its own connection and runs one or more SQL queries. Balances are net qtyin minus
' qtyout, either as raw amounts or divided by each move's coinrate for per-currency figures. The
' daily-stats methods take an opening total up to the start date and then carry a running total
' forward one integer date at a time, while the account statement puts a starting-balance row
' ahead of the period's moves. On failure the error is logged or passed to
' SharedFunctions.ThrowError and Nothing is returned, except in the bank starting-balance report,
' which returns a table named err.
Imports System.Data.SqlClient
Imports System.Text
Imports ElvaTra
Imports SoftexEngine
Imports Telerik.Reporting
Imports SoftexEngine.Data_Handling_Modules

Partial Public Class ReportsDB


#Region " Safes Reports "


#Region " Safe Balances over Currencies "

    ''' <summary>
    ''' Returns one row per safe with a Decimal column per coin, holding that safe's net balance in
    ''' the coin up to and including TillDate_. The result is pivoted in memory from a grouped
    ''' query. A BranchFilter_ of 0 means no branch filter, and ShowActiveAccountsOnly_ keeps only
    ''' safes with active status. Safe names come from AccountsCache_ and coin captions from
    ''' CoinsCache_.
    ''' </summary>
    Public Shared Function GetSafesBalancesReports_OverCurrencies(ByVal TillDate_ As Integer, ByVal BranchFilter_ As Integer, _
                                       ByVal AccountsCache_ As DataTable, ByVal CoinsCache_ As DataTable, _
                                       ByVal ShowActiveAccountsOnly_ As Boolean) As DataTable

        Using SQLCon As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Using SqlDa As New SqlClient.SqlDataAdapter( _
                                "select m.safe as Serial,m.coin,sum(((m.qtyin*@P)/(m.coinrate*@P)) - ((m.qtyout*@P)/(m.coinrate*@P))) as b from safemoves m inner join safes s on s.serial=m.safe" & _
                                " where m.movedate <=@TillDate", SQLCon)

                    With SqlDa.SelectCommand

                        ' BranchFilter_ is an Integer, so comparing it with Nothing tests for 0;
                        ' any nonzero branch adds this condition and, below, its parameter.
                        If Not BranchFilter_ = Nothing Then
                            .CommandText &= " and s.branch=@branch"
                        End If

                        If ShowActiveAccountsOnly_ = True Then
                            .CommandText &= " and s.status=" & SystemEnums.EnumStatus.Active
                        End If

                        With .Parameters
                            ' The numerator and the denominator are both multiplied by @P, so each
                            ' term still equals the quantity divided by coinrate; e.g. qtyin 400
                            ' at coinrate 4 adds 100 to b.
                            .AddWithValue("@P", 1000)
                            .AddWithValue("@tilldate", TillDate_)
                            If Not BranchFilter_ = Nothing Then
                                .AddWithValue("@branch", BranchFilter_)
                            End If
                        End With

                        ' The group by is appended last because the optional where conditions
                        ' above must come before it in the SQL text.
                        .CommandText &= " group by m.safe,m.coin"
                    End With

                    Dim dt_d As New DataTable("d")

                    With SqlDa.SelectCommand.Parameters

                        ' dt_d gets one row per safe and coin pair with the summed balance in b; a
                        ' pair with no moves up to the date has no row.
                        SqlDa.Fill(dt_d)
                    End With

                    Dim dt_Data As New DataTable("D")
                    With dt_Data.Columns
                        .Add("name", GetType(String)).Caption = MC_SharedTranslation.MC_Translation.Fields_Common_use.Accountname()
                        .Add("serial", GetType(Integer))


                        ' One coin column per distinct coin in the result, named c plus the coin
                        ' code (coin 3 gives c3) and defaulting to 0; the name and serial columns
                        ' do not start with c, which the lookup loop below relies on.
                        For Each drCoin As DataRow In SoftexEngine.Softex_Library_Variables_and_Routines.GetUniqueTable(dt_d, "coin").Rows
                            With .Add("c" & drCoin(0), GetType(Decimal))
                                .DefaultValue = 0
                                .Caption = Data_Handling_Modules.GetDataBySerial(drCoin(0), CoinsCache_, "name")
                            End With
                        Next

                    End With

                    Dim dr, drd As DataRow
                    Dim dc As DataColumn
                    Dim coin As Integer

                    ' One output row per distinct safe in the query result, so safes with no moves
                    ' up to TillDate_ do not appear.
                    For Each drd In SoftexEngine.Softex_Library_Variables_and_Routines.GetUniqueTable(dt_d, "serial").Rows

                        dr = dt_Data.NewRow
                        dr("serial") = drd(0)
                        dr("name") = Data_Handling_Modules.GetDataBySerial(dr("serial"), AccountsCache_, "name")


                        For Each dc In dt_Data.Columns
                            If dc.ColumnName.StartsWith("c") Then
                                ' Stripping the c prefix recovers the coin code, which is
                                ' converted implicitly to Integer, e.g. c3 gives 3.
                                coin = dc.ColumnName.Replace("c", "")

                                With dt_d.DefaultView
                                    ' Because the query groups by safe and coin, this filter
                                    ' matches at most one row; a safe with no moves in this coin
                                    ' gets 0.
                                    .RowFilter = "serial=" & drd("serial") & " and coin=" & coin


                                    If .Count > 0 Then
                                        dr(dc.ColumnName) = .Item(0)("b")
                                    Else
                                        dr(dc.ColumnName) = 0
                                    End If
                                End With

                            End If
                        Next

                        dt_Data.Rows.Add(dr)
                    Next

                    ' Marks all added rows unchanged before the table goes to the caller.
                    dt_Data.AcceptChanges()

                    Return dt_Data

                End Using
            Catch ex As Exception
                ' The error is logged with the method name, and the caller receives Nothing
                ' instead of a table.
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @reportsdb.GetSafesBalancesReports_OverCurrencies")
                Return Nothing
            End Try
        End Using
    End Function


#End Region


#Region " Safes Balances Daily Stats "

    ''' <summary>
    ''' Returns one row per integer date from FromDate_ to ToDate_, holding the running net balance
    ''' of active safes at the end of that date; a nonzero Safe_ limits it to that one safe.
    ''' </summary>
    Public Shared Function GetSafesBalancesDailyStats_DataTable(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, Optional ByVal Safe_ As Integer = Nothing) As DataTable

        Dim Dt_Total As New DataTable("d")
        With Dt_Total.Columns
            .Add("movedate", GetType(Integer))
            .Add("amount", GetType(Decimal))
        End With
        Using SqlCon As New SqlConnection(SharedFunctions.GetConStr)
            Try
                ' This first query gives the opening total: every move up to and including
                ' FromDate_, so the first result row already covers that date.
                Using SqlDa As New SqlClient.SqlDataAdapter("select isnull(sum(safemoves.qtyin-safemoves.qtyout),0) from safemoves inner join safes" & _
                                            " on safemoves.safe=safes.serial where safes.status=1 and safemoves.movedate <=@startx" & _
                                            IIf(Safe_ = Nothing, "", " and safemoves.safe=" & Safe_), SqlCon)
                    ' Both parameters are added once here; the first query uses only @startx,
                    ' while the second query reuses this same command and needs both.
                    With SqlDa.SelectCommand.Parameters
                        .AddWithValue("@startx", FromDate_)
                        .AddWithValue("@endx", ToDate_)
                    End With

                    Dim Ctotal As Decimal = Nothing
                    Using Dt_T As New DataTable("t")
                        SqlDa.Fill(Dt_T)
                        ' An aggregate with no group by always returns one row, and isnull turns
                        ' an empty sum into 0, so reading row 0 does not fail when there are no
                        ' moves.
                        Ctotal = Dt_T.Rows(0).Item(0)
                        Dt_Total.Rows.Add(FromDate_, Ctotal)
                    End Using

                    Using Dt_D As New DataTable("d")
                        ' Replacing the text on the same command keeps its parameters; the range
                        ' starts at @startx + 1 because FromDate_ is already in the opening total.
                        SqlDa.SelectCommand.CommandText = "select movedate,isnull(sum(safemoves.qtyin-safemoves.qtyout),0) as b" & _
                                                          " from safemoves inner join safes on safemoves.safe=safes.serial where" & _
                                                          " safes.status=1 and safemoves.movedate between (@startx + 1) and @endx" & _
                                                          IIf(Safe_ = Nothing, "", " and safemoves.safe=" & Safe_) & " group by safemoves.movedate"
                        SqlDa.Fill(Dt_D)
                        Dim f As String
                        ' Each integer date gets a row even when it has no moves, carrying the
                        ' previous total; e.g. an opening of 500, a net +20 on the next date and
                        ' nothing on the one after give 500, 520, 520.
                        For i As Integer = FromDate_ + 1 To ToDate_
                            f = "movedate=" & i
                            If Dt_D.Select(f).Length > 0 Then
                                ' Grouping by movedate leaves at most one row per date, so this
                                ' sum is that date's net change.
                                Ctotal += Dt_D.Compute("sum(b)", f)
                            End If
                            Dt_Total.Rows.Add(i, Ctotal)
                        Next
                        Dt_Total.AcceptChanges()

                    End Using
                    Return Dt_Total
                End Using
            Catch ex As Exception
                ' The error goes to SharedFunctions.ThrowError tagged with the method name; if
                ' that call returns, the caller gets Nothing.
                SharedFunctions.ThrowError(ex.ToString & " :: @MC_Shared.Reportsdb.GetSafesBalancesDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

#End Region


#Region " Safe Account Statement "

    ''' <summary>
    ''' Returns one safe's moves between FromDate_ and ToDate_ inclusive, plus a starting-balance
    ''' row for everything before FromDate_. When Coin_ is enabled, only that coin's moves are used
    ''' and per-coin debit and credit columns are added. DBConnStr_Override_ replaces the default
    ''' connection string unless it is blank.
    ''' </summary>
    Public Shared Function GetSafeAccountStatment(ByVal Safe_ As Integer, ByVal FromDate_ As Integer, _
                                                  ByVal ToDate_ As Integer, _
                                                  ByVal Coin_ As SoftexEngine.OptionalParameters.OptionalInteger, Optional ByVal DBConnStr_Override_ As String = "") As DataTable

        ' A blank or all-space override has a trimmed length of 0, which equals Nothing for an
        ' Integer, so the shared connection string is used.
        Using SQLCon As New SqlConnection(IIf(DBConnStr_Override_.Trim.Length = Nothing, SharedFunctions.GetConStr, DBConnStr_Override_))
            Try
                Dim dt As New DataTable("D")

                If Not Coin_.Enabled Then '---without coin filter override

                    SQLCon.Open()


                    ' Only strictly earlier moves, across all coins and as raw amounts, form the
                    ' starting balance; moves dated FromDate_ belong to the listing.
                    Using sqlCmd_GetStartingBalance As New SqlCommand("select isnull(sum(qtyin-qtyout),0) from Safemoves" & _
                                                                " where Safe=@Safe and movedate<@fromdate", SQLCon)
                        With sqlCmd_GetStartingBalance.Parameters
                            .AddWithValue("@Safe", Safe_)
                            .AddWithValue("@fromdate", FromDate_)
                        End With

                        Dim CFirstBalance As Decimal = sqlCmd_GetStartingBalance.ExecuteScalar

                        ' The same command keeps its @Safe and @fromdate parameters for the
                        ' listing, so only @todate is added.
                        With sqlCmd_GetStartingBalance
                            .CommandText = "select code,movedate,movetext,qtyin,qtyout,coin,coinrate from Safemoves" & _
                                                                " where Safe=@Safe and movedate between @fromdate and @todate order by movedate,serial"
                            .Parameters.AddWithValue("@todate", ToDate_)
                        End With

                        Using sqlDa As New SqlDataAdapter(sqlCmd_GetStartingBalance)
                            sqlDa.Fill(dt)
                        End Using

                        ' A zero starting balance adds no row. Otherwise the added row has no
                        ' movedate or code and holds the balance as qtyin, with coin 0 and rate 1.
                        If Not CFirstBalance = 0 Then

                            Dim dr As DataRow = dt.NewRow()
                            With dr
                                .Item("qtyin") = CFirstBalance
                                .Item("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance()
                                .Item("qtyout") = 0
                                .Item("coin") = 0
                                .Item("coinrate") = 1
                            End With
                            dt.Rows.Add(dr)
                            dt.AcceptChanges()
                        End If

                        ' Only the default view is sorted, and the starting-balance row sits last
                        ' in dt.Rows, so consumers must read through the view; there its empty
                        ' movedate sorts ahead of dated rows, and within a date lower qtyout comes
                        ' first.
                        dt.DefaultView.Sort = "movedate,qtyout,code"

                    End Using

                    SQLCon.Close()

                    Return dt


                Else '---with coin filter

                    SQLCon.Open()

                    Dim CPrevBalance As Decimal
                    Dim CPrevBalance_Coin As Decimal
                    Dim CoinRate As Decimal

                    ' Both starting figures come from one query: prevbalance as raw amounts, and
                    ' prevbalance_coin with each move divided by its own rate.
                    Using sqlCmd_GetStartingBalance As New SqlCommand("select isnull(SUM(qtyin-qtyout),0) as prevbalance,isnull(SUM((qtyin/coinrate)-(qtyout/coinrate)),0) as prevbalance_coin from Safemoves" & _
                                          " where movedate<@fromdate and coin=@coin and Safe=@Safe", SQLCon)

                        With sqlCmd_GetStartingBalance.Parameters
                            .AddWithValue("@Safe", Safe_)
                            .AddWithValue("@fromdate", FromDate_)
                            .AddWithValue("@coin", Coin_.Value)
                        End With

                        With sqlCmd_GetStartingBalance.ExecuteReader
                            If .Read Then
                                CPrevBalance = .Item("prevbalance")
                                CPrevBalance_Coin = .Item("prevbalance_coin")

                                ' The ratio is the weighted average rate of earlier moves; e.g.
                                ' 1000 at rate 4 and 500 at rate 5 give 1500 and 350, so about
                                ' 4.2857. With a zero coin balance, CoinRate stays 0.
                                If Not CPrevBalance_Coin = 0 Then
                                    CoinRate = CPrevBalance / CPrevBalance_Coin
                                End If
                            End If
                            ' The reader is closed before the same command and connection run the
                            ' listing query below.
                            .Close()
                        End With

                        With sqlCmd_GetStartingBalance
                            ' Here qtyin and qtyout are renamed debit and credit, so this table's
                            ' columns differ from those of the branch without a coin filter.
                            .CommandText = "select code,movedate,movetext,qtyin as debit,qtyout as credit,coinrate from Safemoves" & _
                                                             " where Safe=@Safe and movedate between @fromdate and @todate and coin=@coin" & _
                                                             " order by movedate,serial"

                            .Parameters.AddWithValue("@todate", ToDate_)
                        End With

                        Using sqlDa As New SqlDataAdapter(sqlCmd_GetStartingBalance)
                            sqlDa.Fill(dt)


                            '---create coin needed columns [coin debit,coin credit]
                            With dt.Columns
                                .Add("coindebit", GetType(Decimal))
                                .Add("coincredit", GetType(Decimal))
                            End With

                            For Each dr As DataRow In dt.Rows
                                ' Each move is converted with its own rate, e.g. a debit of 400 at
                                ' rate 4 gives a coindebit of 100.
                                dr("coindebit") = dr("debit") / dr("coinrate")
                                dr("coincredit") = dr("credit") / dr("coinrate")
                            Next

                            dt.AcceptChanges()
                        End Using


                        ' The test uses the raw balance, so a row can be added whose coin balance
                        ' and average rate are both 0.
                        If Not CPrevBalance = 0 Then

                            Dim dr As DataRow = dt.NewRow()

                            With dr

                                .Item("debit") = CPrevBalance

                                .Item("coindebit") = CPrevBalance_Coin

                                .Item("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance()
                                .Item("credit") = 0
                                .Item("coincredit") = 0
                                .Item("coinrate") = CoinRate
                            End With

                            dt.Rows.Add(dr)
                            dt.AcceptChanges()

                        End If

                        ' As in the other branch, only the default view is sorted, here by
                        ' movedate, then credit, then code.
                        dt.DefaultView.Sort = "movedate,credit,code"
                    End Using

                    SQLCon.Close()

                    Return dt

                End If


            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ReportsDB.GetSafeAccountStatment")
                Return Nothing
            End Try

        End Using


    End Function

#End Region

#End Region

#Region "Banks Raports"
    ''' <summary>
    ''' Lists each bank move with movecode -1, giving the bank serial, the amount as b and the date;
    ''' when the user has a branch code, only banks in that branch or in branch -1 are included.
    ''' </summary>
    Public Shared Function GetbanksStartingBalanceReport() As DataTable
        Dim Dt_x As New DataTable("d")
        Using SqlCon As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Using SqlDa As New SqlDataAdapter("select e.serial,m.qtyin as b,m.movedate from bankmoves as m" & _
                                                    " inner join banks as e on e.serial=m.bank where m.movecode=" & -1 & _
                                                    IIf(Not StartupRoutines.UserBranchCode = Nothing, " and e.branch in (-1," & StartupRoutines.UserBranchCode & ")", ""), SqlCon)
                    SqlDa.Fill(Dt_x)
                End Using
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                ' On failure the table is returned anyway, renamed err, so callers detect errors
                ' by its name rather than by Nothing.
                Dt_x.TableName = "err"
            End Try
        End Using
        Return Dt_x
    End Function

    ''' <summary>
    ''' Returns the net balance of each active bank, up to and including the till date when it is
    ''' enabled, with the same branch restriction as above; banks with no matching moves get no row.
    ''' </summary>
    Public Shared Function GetBanksBalancesReport(ByVal _tillDate As SoftexEngine.OptionalParameters.OptionalInteger) As DataTable
        Using SqlCon As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim dt_d As New DataTable("d")
                Using SqlCmd As New SqlCommand("Select banks.serial,sum(bankmoves.qtyin-bankmoves.qtyout) as balance from bankmoves inner join" & _
                                                        " banks on banks.serial=bankmoves.bank where banks.status=1" & _
                                                        IIf(_tillDate.Enabled, " and bankmoves.movedate<=" & _tillDate.Value, "") & _
                                                        IIf(Not StartupRoutines.UserBranchCode = Nothing, " and banks.branch in (-1," & StartupRoutines.UserBranchCode & ")", "") & _
                                                        " group by banks.serial", SqlCon)


                    ' Fill opens and closes the connection itself, since it was never opened here.
                    With New SqlDataAdapter(SqlCmd)
                        .Fill(dt_d)
                    End With
                    Return dt_d
                End Using


            Catch ex As Exception
                SharedFunctions.ThrowError(ex.ToString & " :: @Reportsdb.GetBanksBalancesReport")
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns one row per active bank and coin, with the net balance b in coin units, each move
    ''' divided by its own rate; the till date and coin filters apply only when enabled.
    ''' </summary>
    Public Shared Function GetBanksBalances_By_Curruncies_WithExceptionHandling(ByVal _TillDate As _
                                                                                SoftexEngine.OptionalParameters.OptionalInteger, _
                                            ByVal _CoinCode As SoftexEngine.OptionalParameters.OptionalInteger) As DataTable

        Using SqlCon As New SqlConnection(SharedFunctions.GetConStr)
            Try
                ' The where clause is built first; the status goes in through a parameter, while
                ' the optional date and coin values are appended as literals.
                Dim s As New StringBuilder("bank in (select serial from banks where status=@status)")
                With s
                    If _TillDate.Enabled Then
                        .Append(" and movedate<=").Append(_TillDate.Value)
                    End If
                    If _CoinCode.Enabled Then
                        .Append(" and coin=").Append(_CoinCode.Value)
                    End If
                End With

                Using SqlDa As New SqlDataAdapter("select SUM((qtyin/coinrate)-(qtyout/coinrate)) as b,bank,Coin" & _
                                                  " from bankmoves where " & s.ToString & " group by bank,coin", SqlCon)

                    With SqlDa.SelectCommand.Parameters
                        .AddWithValue("@status", SystemEnums.EnumStatus.Active)
                    End With

                    Dim Dt_D As New DataTable("D")
                    SqlDa.Fill(Dt_D)
                    Return Dt_D

                End Using
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ReportsDB.GetBanksBalances_By_Curruncies_WithExceptionHandling")
                Return Nothing

            End Try
        End Using
    End Function


    ''' <summary>
    ''' Uses the same running-total scheme as GetSafesBalancesDailyStats_DataTable, applied to
    ''' active banks and limited to one bank when _Bank is nonzero.
    ''' </summary>
    Public Shared Function GetBanksBalancesDailyStats_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, Optional ByVal _Bank As Integer = Nothing) As DataTable
        Dim Dt_Total As New DataTable("d")
        With Dt_Total.Columns
            .Add("movedate", GetType(Integer))
            .Add("amount", GetType(Decimal))
        End With
        Using SqlCon As New SqlConnection(SharedFunctions.GetConStr)
            Try
                Using SqlDa As New SqlClient.SqlDataAdapter("select isnull(sum(bm.qtyin-bm.qtyout),0) from Bankmoves bm" & _
                                                            " inner join Banks on bm.Bank=Banks.serial where banks.status=1 and bm.movedate<=@startx" & _
                                                            IIf(_Bank = Nothing, "", " and bm.Bank=" & _Bank), SqlCon)
                    With SqlDa.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With

                    Dim Ctotal As Decimal = Nothing
                    Using Dt_T As New DataTable("t")
                        SqlDa.Fill(Dt_T)
                        ' The ungrouped aggregate guarantees one row, and isnull turns an empty
                        ' sum into 0.
                        Ctotal = Dt_T.Rows(0).Item(0)
                        Dt_Total.Rows.Add(_FromDate, Ctotal)
                    End Using

                    Using Dt_D As New DataTable("d")
                        ' The command is reused, so @startx and @endx carry over; starting at
                        ' @startx + 1 avoids counting _FromDate twice.
                        SqlDa.SelectCommand.CommandText = "select movedate,isnull(sum(bm.qtyin-bm.qtyout),0) as b" & _
                                                          " from Bankmoves bm inner join Banks on bm.Bank=Banks.serial where banks.status=1 and bm.movedate between " & _
                                                          "(@startx + 1) and @endx" & _
                                                          IIf(_Bank = Nothing, "", " and bm.Bank=" & _Bank) & " group by bm.movedate"
                        SqlDa.Fill(Dt_D)
                        Dim f As String
                        ' Dates without moves still get a row that holds the unchanged total.
                        For i As Integer = _FromDate + 1 To _ToDate
                            f = "movedate=" & i
                            If Dt_D.Select(f).Length > 0 Then
                                Ctotal += Dt_D.Compute("sum(b)", f)
                            End If
                            Dt_Total.Rows.Add(i, Ctotal)
                        Next
                        Dt_Total.AcceptChanges()

                    End Using
                    Return Dt_Total
                End Using
            Catch ex As Exception
                ' As in the safe version, the error goes to ThrowError, and Nothing is returned if
                ' that call returns.
                SharedFunctions.ThrowError(ex.ToString & " :: @MC_Shared.Reportsdb.GetBanksBalancesDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
#End Region


End Class
