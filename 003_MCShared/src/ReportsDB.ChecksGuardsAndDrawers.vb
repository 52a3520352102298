' Builds report DataTables for checks, guard movements and drawer accounts by composing SQL select
' text from filter arguments and filling a table named "d" through a SqlDataAdapter. Optional
' clauses are appended only when a filter is enabled or an ID is positive or nonzero, so a zero ID
' or a disabled filter widens the result instead of narrowing it. Several methods share the same
' collection-status rule, built around the In_safe and Under_Collection_in_Bank check statuses.
' The methods share no state and each one creates its own connection. Most failures are logged and
' turned into a Nothing result, so callers must test for Nothing before binding.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports MC_SharedTranslation
Imports SoftexEngine

Partial Public Class ReportsDB


    ''' <summary>
    ''' Returns check rows of one CheckType for the checks report, ordered by paydate. Each filter
    ''' adds one clause: CheckStatus ShowAll skips the status test, and a Bank or Safe of zero or
    ''' less skips that column. A disabled date filter skips its range, ShowCoin False ignores
    ''' CoinCode, and CollectionStatus adds the grouped status test. CheckStatus and
    ''' CollectionStatus can both apply at once, and then a row must pass both. For example, Bank=3
    ''' with only the pay filter enabled for 100..200 gives "where [checktype]=… and bank=3 and
    ''' paydate between 100 and 200 order by paydate".
    ''' </summary>
    Public Shared Function GetChecksReportDataTable(ByVal Bank As Integer, ByVal Safe As Integer, ByVal PayDateFilter As DataStructures.ObjDateFilter, ByVal CollectDateFilter As DataStructures.ObjDateFilter, _
                                                    ByVal ShowCoin As Boolean, ByVal CoinCode As Integer, ByVal CheckType As SystemEnums.EnumCheckType, ByVal CheckStatus As SystemEnums.EnumCheckStatus, ByVal CollectionStatus As SystemEnums.EnumCollectionStatus) As DataTable
        Dim mDataTable As New DataTable("d")
        Using Con As New SqlConnection(GetConStr)
            Try
                ' Holds the collection-status clause so that it can be joined onto the end of the
                ' where text. It stays empty for any CollectionStatus other than Collected or
                ' NotCollected.
                Dim _StatusQueryPortion As New System.Text.StringBuilder("")
                With _StatusQueryPortion

                    Select Case CollectionStatus
                        Case SystemEnums.EnumCollectionStatus.Collected
                            ' Collected means the check has left both the In_safe and the
                            ' Under_Collection_in_Bank states, so any other status counts.
                            .Append(" and status not in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                        Case SystemEnums.EnumCollectionStatus.NotCollected
                            ' NotCollected is the exact complement of the Collected case, so those
                            ' two choices split the checks between them.
                            .Append(" and status in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                    End Select
                End With
                ' Every optional part starts with " and", so it can only follow the fixed
                ' checktype test. The date filter values are written straight into the text as
                ' numbers, which matches the integer movedate parameters used further down.
                Using ChecksDataAdapter As New SqlDataAdapter("select serial,status,bankname,person,manualno,paydate,amount,coin,coinrate,closedate,closetext from [checks] " & _
                                                              "where [checktype]=" & CheckType & IIf(CheckStatus = SystemEnums.EnumCheckStatus.ShowAll, "", " and status=" & CheckStatus) & IIf(Bank > 0, " and bank=" & Bank, "") & _
                                                              IIf(Safe > 0, " and safe=" & Safe, "") & IIf(PayDateFilter.Enabled, " and paydate between " & PayDateFilter.FromDate & " and " & PayDateFilter.ToDate, "") & IIf(CollectDateFilter.Enabled, " and closedate between " & CollectDateFilter.FromDate & " and " & CollectDateFilter.ToDate, "") & IIf(ShowCoin, " and coin=" & CoinCode, "") & _
                                                              _StatusQueryPortion.ToString() & " order by paydate", Con)
                    ' Fill opens the still-closed connection and closes it again, so no explicit
                    ' Open is needed here.
                    ChecksDataAdapter.Fill(mDataTable)
                End Using

            Catch ex As Exception
                ' The full exception text goes to ThrowError. If that call returns, the table is
                ' cleared so that the caller receives Nothing rather than a half-filled table.
                SharedFunctions.ThrowError(ex.ToString)
                mDataTable = Nothing
            End Try
        End Using
        Return mDataTable
    End Function

    ''' <summary>
    ''' Returns Daily Recievable Checks According to Pay Date Filter
    ''' </summary>
    ''' <param name="PayDate"></param>
    ''' <param name="Safe"></param>
    ''' <param name="StatusFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetChecksRecievable_Daily_stats(ByVal PayDate As DataStructures.ObjDateFilter, ByVal Safe As Integer, ByVal StatusFilter As SystemEnums.EnumCollectionStatus) As DataTable
        ' Sums receivable check amounts per pay date and per Safe value, giving one row for each
        ' distinct (paydate, safe) pair. For example, two checks dated 100 in safe 2 with amounts
        ' 100 and 50 give a single row of 100, 150, 2. A disabled PayDate filter covers all dates,
        ' and a Safe of zero or less keeps every safe as a separate group.
        Using Con As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                ' The query text stops right after "checktype=" so that the check type value
                ' appended next completes the first condition.
                Dim _ImrovedQuery As New System.Text.StringBuilder("select paydate,SUM(amount) as amount,safe from checks where checktype=")
                With _ImrovedQuery
                    .Append(SystemEnums.EnumCheckType.Recievable)
                    If PayDate.Enabled Then
                        .Append(" and paydate between ").Append(PayDate.FromDate).Append(" and ").Append(PayDate.ToDate)
                    End If
                    If Safe > 0 Then
                        .Append(" and safe=").Append(Safe)
                    End If
                    Select Case StatusFilter
                        Case SystemEnums.EnumCollectionStatus.Collected
                            .Append(" and status not in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                        Case SystemEnums.EnumCollectionStatus.NotCollected
                            .Append(" and status in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                    End Select
                    ' The group by must list every column that is not summed (paydate and safe),
                    ' or the server rejects the select.
                    .Append(" group by paydate,safe")
                End With


                Dim sqlDataAdapter As New SqlClient.SqlDataAdapter(_ImrovedQuery.ToString, Con)
                Using sqlDataAdapter
                    Dim _DataTable As New DataTable("d")
                    sqlDataAdapter.Fill(_DataTable)
                    ' Returning inside the Using blocks still disposes the adapter and then the
                    ' connection, in that order.
                    Return _DataTable
                End Using
                _ImrovedQuery = Nothing
            Catch ex As Exception
                ' A fixed method tag is added to the exception text so that log entries can be
                ' traced back to this report.
                Dim exstr As String = ex.ToString & " :: @ Reportsdb.GetChecksRecievable_Daily_stats"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns Daily Payable Checks According to Pay Date Filter
    ''' </summary>
    ''' <param name="PayDate"></param>
    ''' <param name="Bank"></param>
    ''' <param name="StatusFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetChecksPayable_Daily_stats(ByVal PayDate As DataStructures.ObjDateFilter, ByVal Bank As Integer, ByVal StatusFilter As SystemEnums.EnumCollectionStatus) As DataTable
        ' Payable version of the daily totals. It groups by bank instead of safe, and a Bank of
        ' zero or less keeps every bank as its own group. The status filter and the error handling
        ' work as in the receivable version.
        Using Con As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                ' Selecting bank in place of safe here means the group by further down has to name
                ' bank as well.
                Dim _ImrovedQuery As New System.Text.StringBuilder("select paydate,SUM(amount) as amount,bank from checks where checktype=")
                With _ImrovedQuery
                    .Append(SystemEnums.EnumCheckType.Payable)
                    If PayDate.Enabled Then
                        .Append(" and paydate between ").Append(PayDate.FromDate).Append(" and ").Append(PayDate.ToDate)
                    End If
                    If Bank > 0 Then
                        .Append(" and bank=").Append(Bank)
                    End If
                    Select Case StatusFilter
                        Case SystemEnums.EnumCollectionStatus.Collected
                            .Append(" and status not in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                        Case SystemEnums.EnumCollectionStatus.NotCollected
                            .Append(" and status in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                    End Select
                    .Append(" group by paydate,bank")
                End With


                Dim sqlDataAdapter As New SqlClient.SqlDataAdapter(_ImrovedQuery.ToString, Con)
                Using sqlDataAdapter
                    Dim _DataTable As New DataTable("d")
                    sqlDataAdapter.Fill(_DataTable)
                    Return _DataTable
                End Using
                _ImrovedQuery = Nothing
            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @ Reportsdb.GetChecksPayable_Daily_stats"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Returns Monthly Recievable Checks Amounts According to Paydate Filter
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <param name="Safe"></param>
    ''' <param name="StatusFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetChecksRecievable_Monthly_stats(ByVal Year As Integer, ByVal Safe As Integer, ByVal StatusFilter As SystemEnums.EnumCollectionStatus) As DataTable
        ' Sums receivable amounts per month of a single Year, grouped by Safe. The year range is
        ' always applied, from the value GetFirstDay returns for month 1 to the value GetLastDay
        ' returns for month 12. Column m holds month(dbo.gdate(paydate)), so checks whose paydates
        ' give m=3 and m=11 in safe 1 become two rows.
        Using Con As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim _ImrovedQuery As New System.Text.StringBuilder("select month(dbo.gdate(paydate)) as m,SUM(amount) as amount,safe from checks where checktype=")
                With _ImrovedQuery
                    .Append(SystemEnums.EnumCheckType.Recievable)

                    ' Unlike the daily reports, this range is not optional. Years are never mixed,
                    ' because only the month number is grouped and checks from different years
                    ' would otherwise add up into the same m.
                    .Append(" and paydate between ").Append(Softex_Library_Variables_and_Routines.GetFirstDay(1, Year)).Append(" and ").Append(Softex_Library_Variables_and_Routines.GetLastDay(12, Year))
                    
                    If Safe > 0 Then
                        .Append(" and safe=").Append(Safe)
                    End If
                    Select Case StatusFilter
                        Case SystemEnums.EnumCollectionStatus.Collected
                            .Append(" and status not in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                        Case SystemEnums.EnumCollectionStatus.NotCollected
                            .Append(" and status in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                    End Select
                    ' The grouping repeats the exact month expression used in the select, which
                    ' the server needs because the alias m cannot be used in group by.
                    .Append(" group by month(dbo.gdate(paydate)),safe")
                End With


                Dim sqlDataAdapter As New SqlClient.SqlDataAdapter(_ImrovedQuery.ToString, Con)
                Using sqlDataAdapter
                    Dim _DataTable As New DataTable("d")
                    sqlDataAdapter.Fill(_DataTable)
                    Return _DataTable
                End Using
                _ImrovedQuery = Nothing
            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @ Reportsdb.GetChecksRecievable_Monthly_stats"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns Monthly Payable Checks Amounts According to Paydate Filter
    ''' </summary>
    ''' <param name="Year"></param>
    ''' <param name="Bank"></param>
    ''' <param name="StatusFilter"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function GetCheckspayable_Monthly_stats(ByVal Year As Integer, ByVal Bank As Integer, ByVal StatusFilter As SystemEnums.EnumCollectionStatus) As DataTable
        ' Payable version of the monthly totals. It is grouped by bank, and the Bank filter is
        ' skipped for values of zero or less.
        Using Con As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim _ImrovedQuery As New System.Text.StringBuilder("select month(dbo.gdate(paydate)) as m,SUM(amount) as amount,bank from checks where checktype=")
                With _ImrovedQuery
                    .Append(SystemEnums.EnumCheckType.Payable)

                    ' The range runs from the first day of month 1 to the last day of month 12 of
                    ' the same Year. It is always applied, so the result holds one calendar year
                    ' only.
                    .Append(" and paydate between ").Append(Softex_Library_Variables_and_Routines.GetFirstDay(1, Year)).Append(" and ").Append(Softex_Library_Variables_and_Routines.GetLastDay(12, Year))
                  
                    If Bank > 0 Then
                        .Append(" and bank=").Append(Bank)
                    End If
                    Select Case StatusFilter
                        Case SystemEnums.EnumCollectionStatus.Collected
                            .Append(" and status not in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                        Case SystemEnums.EnumCollectionStatus.NotCollected
                            .Append(" and status in (").Append(SystemEnums.EnumCheckStatus.In_safe).Append(",").Append(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank).Append(")")

                    End Select
                    ' Grouping by the month expression and bank gives at most twelve rows for each
                    ' bank.
                    .Append(" group by month(dbo.gdate(paydate)),bank")
                End With


                Dim sqlDataAdapter As New SqlClient.SqlDataAdapter(_ImrovedQuery.ToString, Con)
                Using sqlDataAdapter
                    Dim _DataTable As New DataTable("d")
                    sqlDataAdapter.Fill(_DataTable)
                    Return _DataTable
                End Using
                _ImrovedQuery = Nothing
            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @ Reportsdb.GetCheckspayable_Monthly_stats"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function

#Region " Guard Traking Report "

    ''' <summary>
    ''' Returns a datatable structured with its column to fit the reporting view template
    ''' </summary>
    ''' <param name="_CodeFilter"></param>
    ''' <param name="_DateFilter"></param>
    ''' <param name="_GuardType"></param>
    ''' <param name="_Coin"></param>
    ''' <param name="_SideCode"></param>
    ''' <param name="_MoveCode"></param>
    ''' <returns> Datatable </returns>
    ''' <remarks></remarks>
    Public Shared Function GetGuards_ListingReport_DataTable(ByVal _CodeFilter As DataStructures.ObjRangeFilter, ByVal _DateFilter As DataStructures.ObjRangeFilter, ByVal _GuardType As SystemEnums.EnumGuardTypes, ByVal _Coin As DataStructures.ObjCoinFilter, ByVal _SideCode As Integer, ByVal _MoveCode As Integer, ByVal _GuardTypes_List As List(Of SystemEnums.EnumGuardTypes), ByVal _ShowGtypeField As Boolean) As DataTable
        ' Lists guard movement rows for the listing report. Each row carries a check count (qty)
        ' and a total amount, worked out per serial by the dbo.GetGuardChecksCount and
        ' dbo.GetGuardTotalAmount functions. The gtype column is selected only when
        ' _ShowGtypeField is True, so a template that binds gtype needs that flag.
        ' _GuardTypes_List must not be Nothing, because its Count is read, while an empty list
        ' adds no clause. A _SideCode or _MoveCode of 0 means no filter.
        Dim mDataTable As New DataTable("d")
        Using Con As New SqlConnection(GetConStr)
            Try
                ' "serial<>0" takes out serial 0 and gives a base condition, so that each optional
                ' clause can start with " and". The single _GuardType test and the
                ' _GuardTypes_List "in" test can apply together, and then a row must match both.
                Using GuardsDataAdapter As New SqlDataAdapter("select coin,coinrate,code,serial,movedate,movetext,sidename,dbo.GetGuardChecksCount(serial) as qty,dbo.GetGuardTotalAmount(serial) as amount" & IIf(_ShowGtypeField, ",gtype", "") & " from guards where serial<>0" & _
                                                              IIf(_GuardType = SystemEnums.EnumGuardTypes.Show_All, "", " and gtype=" & _GuardType) & IIf(_CodeFilter.Enabled, " and code between " & _CodeFilter.FromValue & " and " & _CodeFilter.ToValue, "") & IIf(_DateFilter.Enabled, " and movedate between " & _DateFilter.FromValue & " and " & _DateFilter.ToValue, "") & _
                                                              IIf(_Coin.Enabled, " and coin=" & _Coin.Coin, "") & IIf(_SideCode = 0, "", " and sidecode=" & _SideCode) & IIf(_MoveCode = 0, "", " and movecode=" & _MoveCode) & IIf(_GuardTypes_List.Count = 0, "", " and gtype in (" & GetSqlStringFromListOfObjects(_GuardTypes_List) & ")") & " order by movedate,serial", Con)
                    ' Rows come back ordered by movedate, and then by serial, so that moves on the
                    ' same day keep a stable order.
                    GuardsDataAdapter.Fill(mDataTable)
                    Return mDataTable
                End Using
            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @ GuardAccount.GetGuardsReportDataTable"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using


    End Function
#End Region


    ''' <summary>
    ''' Lists the checks of one type that were still open on _OnDate: they were moved by a guard
    ''' dated on or before that day, and their closedate is 0 or later than that day. With
    ''' _OnDate=500, a check moved at 480 and closed at 520 is listed, one closed at 490 is not, and
    ''' one with closedate 0 is listed. This query uses parameters instead of text joining.
    ''' </summary>
    Public Shared Function GetChecksBalanceReportsOnDate(ByVal _CheckType As SystemEnums.EnumCheckType, ByVal _OnDate As Integer) As DataTable
        Dim ResultDataTable As New DataTable("d")
        Using Con As New SqlConnection(GetConStr)

            Try
                ' The inner query lists check serials from GuardChecksView joined to guards on the
                ' guard serial. Since the outer query tests "serial in" that list, a check linked
                ' to several guards still appears only once.
                Using ChecksDetailsAdapter As New SqlDataAdapter("select serial,status,bankname,person,manualno,paydate,amount,coin,coinrate from [checks] where serial in (select distinct [checkserial] from GuardChecksView c inner join guards g on g.serial=c.guard where g.movedate<=@movedate and (c.closedate=0  or c.closedate>@movedate) and c.checktype=@checktype) order by paydate", Con)
                    With ChecksDetailsAdapter.SelectCommand.Parameters
                        .AddWithValue("@checktype", _CheckType)
                        .AddWithValue("@movedate", _OnDate)
                    End With

                    ChecksDetailsAdapter.Fill(ResultDataTable)
                    Return ResultDataTable
                End Using
            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @ReportsDB.GetChecksBalanceReportsOnDate"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Lists receivable checks that were issued to a client through check-movement guards,
    ''' optionally limited by pay date, by status and by client code. A _StatusFilters of Nothing
    ''' applies no status test. An empty list raises an exception, which the Catch block logs, and
    ''' the method then returns Nothing. A _ClientCode of 0 covers all clients.
    ''' </summary>
    Public Shared Function GetReceivablesRelatedToSpecificClients_WithExceptionHandling(Optional _StatusFilters As List(Of SystemEnums.EnumCheckStatus) = Nothing, Optional ByVal _ClientCode As Integer = 0, Optional ByVal _PayDatefilter As DataStructures.ObjRangeFilter = Nothing) As DataTable
        Try
            Dim _result As New System.Text.StringBuilder("select serial,paydate,coin,coinrate,amount,person,bankname,manualno,status,rejected from checks where checktype=")
            _result.Append(SystemEnums.EnumCheckType.Recievable) '1
            With _result
                If Not IsNothing(_PayDatefilter) AndAlso _PayDatefilter.Enabled Then
                    .Append(" and paydate between ").Append(_PayDatefilter.FromValue).Append(" and ").Append(_PayDatefilter.ToValue)
                End If
                If Not IsNothing(_StatusFilters) Then
                    If _StatusFilters.Count > 0 Then
                        ' The flag puts a comma before every status except the first, so a list of
                        ' two statuses s1 and s2 becomes " and status in (s1,s2)".
                        Dim mFirstIteration As Boolean = True
                        .Append(" and status in (")
                        For Each _st As SystemEnums.EnumCheckStatus In _StatusFilters
                            If mFirstIteration Then
                                mFirstIteration = False
                            Else
                                .Append(",")
                            End If
                            .Append(_st)
                        Next
                        .Append(")")
                    Else
                        Throw New Exception("_StatusFilter List is passed without Elements")
                    End If
                End If
                ' Opens two nested subqueries: check serials from guardchecks whose guard is one
                ' of the guards with the given gtype and movecode.
                .Append(" and serial in (select distinct [check] from guardchecks where guard in (select serial from guards where gtype=").Append(SystemEnums.EnumGuardTypes.Chek_Movement) '0
                .Append(" and movecode=").Append(SystemEnums.EnumMovementType.Recievable_Check_Issue_To_Client) '1
                If _ClientCode <> 0 Then
                    .Append(" and sidecode=").Append(_ClientCode)
                End If
                ' Closes both subqueries opened above, the inner guards select first and then the
                ' guardchecks select. Any clause added before this point lands inside the guards
                ' select.
                .Append("))")
                .Append(" order by paydate")
            End With


            Dim _dt As New DataTable("d")
            ' The adapter is given the connection string rather than a connection, so it creates
            ' and owns its own connection for the Fill.
            Using _SqlDataAdapter As New SqlDataAdapter(_result.ToString, GetConStr)

                ' Multiplies the command's current timeout by 30. With the SqlCommand default of
                ' 30 seconds this gives 900 seconds for the nested subqueries.
                _SqlDataAdapter.SelectCommand.CommandTimeout = _SqlDataAdapter.SelectCommand.CommandTimeout * 30
                _SqlDataAdapter.Fill(_dt)
            End Using

            Return _dt
        Catch ex As Exception
            Dim eStr As String = ex.ToString + ":: @ReportsDB.GetReceivablesRelatedToSpecificClients_WithExceptionHandling"
            Softex_Library_Variables_and_Routines.LogError(eStr)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the movements of one drawer as movetext, movedate, withdrawals and deposits, ordered
    ''' by movedate and then serial. When a date range is enabled, one more row holds the balance
    ''' from before the range. That row is appended after the fetched movements, and its movedate is
    ''' left unset.
    ''' </summary>
    Public Shared Function GetDrawerDetailedAccountStatment_DataTable(ByVal _Drawer As Integer, ByVal _DateRange As DataStructures.ObjRangeFilter) As DataTable
        Dim ResultDataTable As New DataTable("d")
        Using Con As New SqlConnection(GetConStr)

            Try
                ' The range clause and its @startx/@endx parameters are added only together, so a
                ' disabled range leaves no unbound parameters in the query.
                Using Mycmd As New SqlCommand("select movetext,movedate,withdrawals,deposits from drawings where drawer=@serial " & IIf(_DateRange.Enabled, "and movedate between @startx and @endx", "") & " order by movedate,serial", Con)

                    With Mycmd.Parameters
                        .AddWithValue("@serial", _Drawer)
                        If _DateRange.Enabled Then
                            .AddWithValue("@startx", Convert.ToInt32(_DateRange.FromValue))
                            .AddWithValue("@endx", Convert.ToInt32(_DateRange.ToValue))
                        End If
                    End With

                    Using DrawerMoveAdapter As New SqlDataAdapter(Mycmd)
                        DrawerMoveAdapter.Fill(ResultDataTable)
                    End Using


                End Using
                ' Without a range the statement already starts from the drawer's first movement,
                ' so an opening balance is needed only when the range cuts off earlier rows.
                If _DateRange.Enabled Then
                    Dim _oldHistory As Decimal = 0
                    ' isnull turns an empty earlier history into 0, so ExecuteScalar never returns
                    ' DBNull and the Decimal conversion below succeeds.
                    Using _Command As New SqlCommand("select isnull(sum(deposits-withdrawals),0) from drawings where drawer=@serial and movedate<@startx", Con)
                        With _Command.Parameters
                            .AddWithValue("@serial", _Drawer)
                            .AddWithValue("@startx", Convert.ToInt32(_DateRange.FromValue))
                        End With
                        ' ExecuteScalar, unlike Fill, does not open the connection itself, so it
                        ' is opened here and closed straight after.
                        Con.Open()

                        _oldHistory = CType(_Command.ExecuteScalar, Decimal)
                        Con.Close()

                    End Using
                    ' The sign picks the column. For example, earlier deposits of 500 and
                    ' withdrawals of 800 give -300, which becomes a row with withdrawals 300 and
                    ' deposits 0. A balance of exactly 0 adds no row.
                    Select Case _oldHistory
                        Case Is > 0
                            Dim _newRow As DataRow = ResultDataTable.NewRow
                            With _newRow
                                _newRow("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance
                                _newRow("withdrawals") = 0
                                _newRow("deposits") = _oldHistory
                            End With
                            ResultDataTable.Rows.Add(_newRow)
                        Case Is < 0
                            Dim _newRow As DataRow = ResultDataTable.NewRow
                            With _newRow
                                _newRow("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance
                                _newRow("withdrawals") = Math.Abs(CType(_oldHistory, Decimal))
                                _newRow("deposits") = 0
                            End With
                            ResultDataTable.Rows.Add(_newRow)
                    End Select
                    ' Marks all rows, including the added opening-balance row, as Unchanged, so
                    ' the table does not report pending inserts.
                    ResultDataTable.AcceptChanges()
                End If
                Return ResultDataTable

            Catch ex As Exception
                Dim exstr As String = ex.ToString & " :: @Reportsdb.GetDrawerDetailedAccountStatment_DataTable"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Sums withdrawals and deposits per drawer for movements between _FromDate and _ToDate, one
    ''' row per drawer serial. Because of the inner join and the grouping, drawers with no movements
    ''' in the range do not appear at all. A _BranchFilter of 0 and a _DrawerType of All_Accounts
    ''' each skip their clause.
    ''' </summary>
    Public Shared Function GetDrawersActivitySummary_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _DrawerType As SystemEnums.EnumDrawerAccountType, ByVal _BranchFilter As Integer) As DataTable
        Using Con As New SqlConnection(GetConStr)
            Dim _resultContainer As New DataTable("d")
            Try

                ' The branch test always adds -1 to the chosen branch, so drawers whose branch is
                ' -1 show up under every branch filter.
                Using _Command As New SqlCommand("select sum(withdrawals) as withdrawals,sum(deposits) as deposits,drawers.serial from drawings inner join drawers on drawers.serial=drawings.drawer where movedate between @startx and @endx" & IIf(_BranchFilter = 0, "", " and drawers.branch in (-1," & _BranchFilter & ")") & _
                                                     IIf(_DrawerType = SystemEnums.EnumDrawerAccountType.All_Accounts, "", " and drawers.acctype=" & _DrawerType) & " group by drawers.serial", Con)

                    With _Command.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)

                    End With

                    Using DrawerMoveAdapter As New SqlDataAdapter(_Command)
                        DrawerMoveAdapter.Fill(_resultContainer)
                    End Using
                End Using

                Return _resultContainer
            Catch ex As Exception
                Dim exstr As String = ex.ToString & ":: @ Reportsdb.GetDrawersActivitySummary_DataTable"
                Softex_Library_Variables_and_Routines.LogError(exstr)
                Return Nothing
            End Try
        End Using
    End Function
End Class
