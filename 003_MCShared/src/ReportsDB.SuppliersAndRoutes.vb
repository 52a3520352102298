' Builds reports on supplier account movements and on route visits to clients. Each shared method
' opens its own connection, builds one SELECT from its flag and code arguments, and fills a
' DataTable named "d". A filter code of zero means that filter is skipped. In every supplier
' query, a user branch code keeps only suppliers of that branch or of branch -1. Failures are
' handled in three ways: some methods pass the exception text to ThrowError, others to LogError
' and then return Nothing, and the starting-balance report returns its table renamed "err".
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine.Data_Handling_Modules
Imports Telerik.WinControls.UI
Imports SoftexEngine

Partial Public Class ReportsDB

#Region "Suppliers Reports .."

    ''' <summary>
    ''' Returns one row per supplier with status 1. A non-empty DBConnStr_Override_ replaces the
    ''' default connection string. The name column is added only when ShowSupplierNameCol_ is set,
    ''' but rows are still ordered by name either way.
    ''' </summary>
    Public Shared Function GetSuppliersBalances(Optional BranchCode As Integer = 0, Optional TillDate As Integer = 0, Optional DBConnStr_Override_ As String = "", Optional ShowSupplierNameCol_ As Boolean = False) As DataTable
        Dim ConnStr As String = GetConStr()
        If DBConnStr_Override_.Length > 0 Then ConnStr = DBConnStr_Override_
        Using cn As New SqlConnection(ConnStr)
            Using cmd As New SqlClient.SqlCommand("", cn)
                Dim whereclause = "status=1"
                ' This user branch restriction and the BranchCode filter below must both hold. For
                ' example, a user branch of 3 with BranchCode 5 requires branch=5 and branch in
                ' (-1,3), which matches no supplier.
                If StartupRoutines.UserBranchCode <> Nothing Then whereclause += " and branch in (-1," & StartupRoutines.UserBranchCode & ")"
                If BranchCode <> 0 Then
                    whereclause &= " and branch=@branchcode"
                    cmd.Parameters.AddWithValue("@branchcode", BranchCode)
                End If
                ' A TillDate of zero reads the stored current balances from SuppliersBalances. Any
                ' other value computes each supplier's balance as of that date through
                ' dbo.GetSupplierBalanceOn on the suppliers table.
                If TillDate = 0 Then
                    cmd.CommandText = "Select serial,balance" & IIf(ShowSupplierNameCol_, ",name", "") & " from SuppliersBalances where " & whereclause & " order by name"
                Else
                    cmd.CommandText = "select serial,dbo.GetSupplierBalanceOn(serial,@tilldate) as balance" & IIf(ShowSupplierNameCol_, ",name", "") & " from suppliers where " & whereclause & " order by name"
                    cmd.Parameters.AddWithValue("@tilldate", TillDate)
                End If
                Try
                    Dim dt As New DataTable("d")
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(dt)
                    End Using
                    Return dt
                Catch ex As Exception
                    ' The full exception text is tagged with the method name; the caller gets
                    ' Nothing if execution continues past ThrowError.
                    ThrowError(ex.ToString & " :: @ReportsDB.GetSuppliersBalances")
                    Return Nothing
                End Try
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Lists every suppmoves row with movecode -1, joined to its supplier, with the invoices value
    ''' returned as column b. There is no grouping, so a supplier with two such moves appears twice.
    ''' On failure the error is logged and the partly filled table comes back renamed "err" instead
    ''' of Nothing, so callers must check TableName.
    ''' </summary>
    Public Shared Function GetSuppliersStartingBalanceReport() As DataTable
        Dim dt As New DataTable("d")
        Using cn As New SqlConnection(GetConStr())
            Try
                Using cmd As New SqlClient.SqlDataAdapter("select suppliers.serial,suppmoves.invoices as b,suppmoves.movedate from suppmoves inner join suppliers on suppliers.serial=suppmoves.supplier where suppmoves.movecode=" & -1 & IIf(UserBranchCode <> Nothing, " and suppliers.branch in (-1," & UserBranchCode & ")", ""), cn)
                    cmd.Fill(dt)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                dt.TableName = "err"
            End Try
        End Using
        Return dt
    End Function
    ''' <summary>
    ''' Sums each supplier's moves between StartDate and EndDate inclusive, grouped by serial. The
    ''' inner join drops suppliers with no moves in the period. Each amount column is present only
    ''' when its flag is set, and isnull turns a missing sum into 0.
    ''' </summary>
    Public Shared Function GetSuppliersActivityReport(StartDate As Integer, EndDate As Integer, BranchCode As Integer, _ShowPurchases As Boolean, _
                                                     _ShowPaymentsColumn As Boolean, _ShowDiscountColumn As Boolean, _ShowReturnedColumn As Boolean, _
                                                     _ShowPreBalanceColumn As Boolean, _ShowSupplierNameColumn As Boolean, Optional _SuppliersCacheTBL As DataTable = Nothing) As DataTable
        Dim dt As New DataTable("d")
        Using CN As New SqlConnection(GetConStr)
            Try
                ' PreBalance is taken at StartDate - 1, the balance just before the period; for
                ' StartDate 500 it is the balance on 499.
                Dim da As New SqlClient.SqlDataAdapter("Select suppliers.serial" & IIf(_ShowPreBalanceColumn, ",dbo.GetsupplierBalanceOn(suppliers.serial," & StartDate - 1 & ") as PreBalance", "") & IIf(_ShowPurchases, ",isnull(sum(suppmoves.invoices),0) as invoices", "") & IIf(_ShowReturnedColumn, ",isnull(sum(suppmoves.returned),0) as returned", "") & IIf(_ShowPaymentsColumn, ",isnull(sum(suppmoves.payments),0) as payments", "") & IIf(_ShowDiscountColumn, ",isnull(sum(suppmoves.discount),0) as discount", "") & " from suppliers inner join suppmoves on suppliers.serial=suppmoves.supplier where suppliers.status=1 and suppmoves.movedate between " & StartDate & " and " & EndDate & IIf(BranchCode = 0, "", " and suppliers.branch=" & BranchCode) & IIf(UserBranchCode <> Nothing, " and suppliers.branch in (-1," & UserBranchCode & ")", "") & " group by suppliers.serial", CN)
                Using da
                    da.Fill(dt)
                End Using
                If _ShowSupplierNameColumn Then
                    ' Names are looked up locally rather than in the SQL. A caller running several
                    ' reports can pass one suppliers table to avoid reloading it; otherwise it is
                    ' loaded here once per call.
                    If IsNothing(_SuppliersCacheTBL) Then _SuppliersCacheTBL = GetsuppliersTbl()
                    dt.Columns.Add("name", GetType(String))
                    For Each row As DataRow In dt.Rows
                        row("name") = GetDataBySerial(CInt(row("serial")), _SuppliersCacheTBL, "name")
                    Next
                    ' AcceptChanges makes the filled-in names count as unchanged data. The sort
                    ' applies only to DefaultView, so dt.Rows keep the order the server returned,
                    ' which has no ORDER BY.
                    dt.AcceptChanges()
                    dt.DefaultView.Sort = "name"
                End If
                Return dt
            Catch ex As Exception
                ThrowError(ex.ToString & " :: @ ReportsDB.GetSuppliersActivityReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Pairs each type-2 document in the date range with its supplier and with the suppmoves row
    ''' sourced from that document whose movecode is Taxes_Discount. The amount is net minus sales
    ''' taxes, and rows are ordered by document date. On error the exception is logged and Nothing
    ''' is returned.
    ''' </summary>
    Public Shared Function GetPurchasesTaxesDiscountLegalReportFullDataTable(FromDate As Integer, ToDate As Integer) As DataTable
        Dim DT As New DataTable("d")
        Using cn As New SqlConnection(GetConStr)
            Try
                Using cmd As New SqlClient.SqlCommand("select suppmoves.recno,suppmoves.discount,suppliers.name,suppliers.taxesno,suppliers.commercialno,documentsview.net-documentsview.salestaxes as amount,documentsview.code,documentsview.movedate from (documentsview inner join suppliers on suppliers.serial=documentsview.sidecode) inner join suppmoves on suppmoves.sourcedoc=documentsview.serial where documentsview.doctype=2 and suppmoves.movecode=@movecode and documentsview.movedate between @startx and @endx " & IIf(UserBranchCode <> Nothing, " and suppliers.branch in (-1," & UserBranchCode & ")", "") & " order by documentsview.movedate", cn)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        .AddWithValue("@movecode", SystemEnums.EnumSuppMovesCodes.Taxes_Discount)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(DT)
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " ::Source: ReportsDB.GetPurchasesTaxesDiscountLegalReport")
                DT = Nothing
            End Try
        End Using
        Return DT
    End Function
    ''' <summary>
    ''' Gives one row per movedate in the range with that day's purchase, return, discount and
    ''' payment totals across all suppliers. Days without moves are absent rather than zero. An
    ''' override connection string that is blank or only spaces falls back to GetConStr.
    ''' </summary>
    Public Shared Function GetSuppliersTotalTransactionsDailyStats_DataTable(_FromDate As Integer, _ToDate As Integer, Optional _ConnStr As String = "") As DataTable
        Using CN As New SqlConnection(IIf(_ConnStr.Trim.Length = 0, GetConStr, _ConnStr))
            Try
                Using da As New SqlClient.SqlDataAdapter("select sm.movedate,isnull(sum(sm.invoices),0) as purchases,isnull(sum(sm.returned),0) as returned,isnull(SUM(sm.discount),0) as discount,isnull(SUM(sm.payments),0) as payments from suppmoves sm inner join suppliers s on s.serial=sm.supplier where sm.movedate between @startx and @endx" & IIf(UserBranchCode <> Nothing, " and s.branch in (-1," & UserBranchCode & ")", "") & " group by sm.movedate", CN)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @MC_Shared.Reportsdb.GetClientsTotalTransactionsDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

#End Region

#Region "Collection Reports"
    ''' <summary>
    ''' Treats each RouteMoves row as one visit. Correlated subqueries measure the type 4 and 8
    ''' documents issued to that client on that date. The visit filters are set on the inner query,
    ''' and the success and failure flags are applied to the derived table afterwards.
    ''' </summary>
    Public Shared Function GetDetailedRouteMovesVisitsReports(_FromDate As Integer, _toDate As Integer, _Route As Integer, _Vehicle As Integer, _driver As Integer, _SuperVisor As Integer, _SalesMan As Integer, _Ctype As Integer, _Area As Integer, _Client As Integer, _MainGroup As Integer, _ItemCode As Integer, _ShowSuccessVisits As Boolean, _ShowFailedVisits As Boolean) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Dim sb As New StringBuilder("select * from (")
                sb.Append("select rm.movedate,rm.route,rm.vehicle,rm.driver,rm.supervisor,rm.salesman,rm.client")
                ' The item code and main group conditions are combined with AND when both are
                ' given. They restrict DocValue and the three item columns, but not DocCount.
                Dim _WhereItemsClause As String = IIf(_ItemCode = 0, "", " and im.itemcode=" & _ItemCode) & IIf(_MainGroup = 0, "", " and im.itemcode in (select serial from items where maingroup=" & _MainGroup & ")")
                sb.Append(",(select COUNT(*) from documents d where d.doctype in (4,8) and d.sidecode=rm.client and d.movedate=rm.movedate) as DocCount")
                ' With a filter, DocValue sums the documents that hold a filtered item.
                sb.Append(",isnull((select SUM(amount-discount+additions+salestaxes) from documents d where d.doctype in (4,8) and d.sidecode=rm.client and d.movedate=rm.movedate" & IIf(_WhereItemsClause = "", "", " and d.serial in (select im.document from itemmoves im where 1=1" & _WhereItemsClause & ")") & "),0) as DocValue")
                sb.Append(",isnull((select SUM(im.qtyout * im.price) from documents d inner join itemmoves im on im.document=d.serial where d.doctype in (4,8) and d.sidecode=rm.client and d.movedate=rm.movedate" & _WhereItemsClause & "),0) as itemsvalue")
                sb.Append(",isnull((select SUM(im.qtyout) from documents d inner join itemmoves im on im.document=d.serial where d.doctype in (4,8) and d.sidecode=rm.client and d.movedate=rm.movedate" & _WhereItemsClause & "),0) as ItemsQty")
                ' ItemsCount counts distinct item codes, so an item sold on two documents in the
                ' same visit counts once.
                sb.Append(",isnull((select count(*) from (select distinct im.itemcode from documents d inner join itemmoves im on im.document=d.serial where d.doctype in (4,8) and d.sidecode=rm.client and d.movedate=rm.movedate" & _WhereItemsClause & ")derivedtbl),0) as ItemsCount")
                sb.Append(" from RouteMoves rm")
                sb.Append(" where rm.movedate between ").Append(_FromDate).Append(" and ").Append(_toDate)
                If _Route <> 0 Then sb.Append(" and rm.route=").Append(_Route)
                If _Vehicle <> 0 Then sb.Append(" and rm.vehicle=").Append(_Vehicle)
                If _driver <> 0 Then sb.Append(" and rm.driver=").Append(_driver)
                If _SuperVisor <> 0 Then sb.Append(" and rm.supervisor=").Append(_SuperVisor)
                If _SalesMan <> 0 Then sb.Append(" and rm.salesman=").Append(_SalesMan)
                If _Client <> 0 Then sb.Append(" and rm.client=").Append(_Client)
                ' The treecode prefix match takes the chosen client type and all of its
                ' descendants. A node with treecode '01' also matches '0103' and '010305'. The
                ' area filter below works the same way.
                If _Ctype <> 0 Then sb.Append(" and rm.client in (select serial from clients where ctype in (select serial from ctypes where treecode like (select treecode from ctypes where serial=").Append(_Ctype).Append(") + '%'))")
                If _Area <> 0 Then sb.Append(" and rm.client in (select serial from clients where area in (select serial from areas where treecode like (select treecode from areas where serial=").Append(_Area).Append(") + '%'))")

                ' Route moves with client 0 are dropped here.
                sb.Append(") derivedtbl where client<>0")
                ' A visit counts as successful when DocCount is above zero. With both flags false
                ' the two conditions contradict each other and no rows are returned. Because
                ' DocCount ignores the item filters, a visit whose documents lack the filtered
                ' item still counts as successful, with zero item values.
                If _ShowFailedVisits = False Then sb.Append(" and doccount>0")
                If _ShowSuccessVisits = False Then sb.Append(" and doccount=0")

                Dim DT As New DataTable("d")
                Using ada As New SqlClient.SqlDataAdapter(sb.ToString, cn)
                    ada.Fill(DT)
                End Using
                Return DT
            Catch ex As Exception
                LogError(ex.ToString & " :: @ ReportsDB.GetDetailedRouteMovesVisitsReports")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Totals RouteMovesSalesStats_View per route over the inclusive date range, adding a filter
    ''' for each nonzero code. The supervisor value is sent as a parameter; the other codes are
    ''' written into the text.
    ''' </summary>
    Public Shared Function GetRoutesVisitsPerformanceStats_DataTable(_FromDate As Integer, _ToDate As Integer, _Route As Integer, _Client As Integer, _SalesMan As Integer, _SuperVisor As Integer, _Vehicle As Integer, _Driver As Integer) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")

                Dim sb As New StringBuilder("select route,SUM(clientscount) as visits,sum(SalesDocCount) as success,SUM(itemssalesvalue) as itemsvalue,SUM(SalesItemsCount) as itemscount,SUM(docnet) as netdocvalue from RouteMovesSalesStats_View where")
                With sb
                    .Append(" movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate)
                    If _Route <> Nothing Then .Append(" and [route]=").Append(_Route)
                    If _SalesMan <> Nothing Then .Append(" and salesman=").Append(_SalesMan)
                    If _SuperVisor <> Nothing Then .Append(" and supervisor=@supervisor")

                    If _Driver <> Nothing Then .Append(" and driver=").Append(_Driver)

                    If _Client <> Nothing Then .Append(" and client=").Append(_Client)

                    If _Vehicle <> Nothing Then .Append(" and vehicle=").Append(_Vehicle)

                    .Append(" group by route")
                End With
                Using da As New SqlClient.SqlDataAdapter(sb.ToString, cn)
                    da.SelectCommand.Parameters.AddWithValue("@supervisor", _SuperVisor)
                    da.Fill(DT)
                End Using

                ' The success rate is success divided by visits times 100; for example, 8
                ' successful visits out of 20 gives 40. A route with zero visits gets 0 instead of
                ' dividing by zero.
                DT.Columns.Add("successrate", GetType(Decimal)).DefaultValue = 0


                For Each row As DataRow In DT.Rows
                    If row("visits") = 0 Then
                        row("successrate") = 0
                    Else
                        row("successrate") = (row("success") / row("visits")) * 100
                    End If
                Next

                Return DT
            Catch ex As Exception
                LogError(ex.ToString & " :: @ Reportsdb.GetRoutesVisitsPerformanceStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists RouteClients rows joined to their clients. Each Show flag adds its columns, and
    ''' nonzero route, branch and client codes narrow the rows. The branch is matched through the
    ''' route's own branch in the routes table.
    ''' </summary>
    Public Shared Function GetRouteClientsReport_DataTable(_Route As Integer, _Client As Integer, _Branch As Integer, _ShowClientAddress As Boolean, _ShowRouteRemarks As Boolean, _ShowRouteSecurityColumns As Boolean, _ShowClientPhones_Cols As Boolean, _ShowActiveClients As Boolean, _ShowInActiveClients As Boolean, _ShowRouteColumn As Boolean, _ShowClientContactPerson As String) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Dim DT As New DataTable("d")
                ' Clearing the active flag drops status 1, and clearing the inactive flag drops
                ' status 0. With both cleared, only clients with some other status remain. The
                ' condition r.serial<>0 excludes the row with serial 0.
                Using ada As New SqlClient.SqlDataAdapter("select r.serial,r.client" & IIf(_ShowRouteColumn, ",r.route", "") & IIf(_ShowRouteSecurityColumns, ",r.scode as RouteScode,r.servernow as RouteServerNow", "") & IIf(_ShowRouteRemarks, ",r.remarks as RouteRemarks", "") & IIf(_ShowClientAddress, ",c.address", "") & IIf(_ShowClientContactPerson, ",c.person", "") & IIf(_ShowClientPhones_Cols, ",c.phone,c.fax,c.mobile", "") & " from RouteClients r inner join clients c on c.serial=r.Client where r.serial<>0" & IIf(_Route <> 0, " and r.route=" & _Route, "") & IIf(_ShowActiveClients = True, "", " and c.status<>" & 1) & IIf(_ShowInActiveClients = True, "", " and c.status<>" & 0) & IIf(_Branch <> 0, " and r.route in (Select serial from [routes] where branch=" & _Branch & ")", "") & IIf(_Client <> 0, " and r.client=" & _Client, ""), cn)
                    ada.Fill(DT)
                End Using
                Return DT
            Catch ex As Exception
                LogError(ex.ToString & " :: @Reportsdb.GetRouteClientsReport_DataTable")
                Return Nothing
            End Try
        End Using

    End Function

#End Region

End Class
