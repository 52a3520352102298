' Builds report queries against the clients, cmoves, documents and item-move views and returns the
' results as DataTables, along with small helpers that join integer lists for SQL IN clauses, find
' or add DataTable rows, replace DBNull values, and recognise duplicate-key errors. Each report
' opens its own SqlConnection from GetConStr and composes the SELECT text from its filters, where
' a zero argument means no filter. It then fills a table through a SqlDataAdapter and on failure
' logs and returns Nothing or passes the error to ThrowError. The client reports can add a name
' column by looking up each serial in a client cache table through GetDataBySerial. The last
' report runs three statements in one batch and merges the result sets per client in memory.
#Region "Options"
Option Explicit On
Option Infer Off
Imports SoftexEngine
#End Region


Partial Public Class ReportsDB

    ''' <summary>
    ''' Joins the integers with commas and no spaces for use inside an SQL IN (...) list; for
    ''' example {3,7,12} gives "3,7,12". An empty list gives an empty string, so callers must check
    ''' Count before writing "in (" around it.
    ''' </summary>
    Public Shared Function GetSqlStringFromListOfObjects(ByVal L As List(Of Integer)) As String
        Dim strx As New System.Text.StringBuilder
        For Each ItemX As Integer In L
            ' The length test puts a comma before every item except the first.
            If strx.Length = 0 Then
                strx.Append(ItemX.ToString)
            Else
                strx.Append(",").Append(ItemX.ToString)
            End If
        Next
        Return strx.ToString
    End Function
    ''' <summary>
    ''' Joins the guard type values in the same way, written as their underlying integer codes.
    ''' </summary>
    Private Shared Function GetSqlStringFromListOfObjects(ByVal L As List(Of SystemEnums.EnumGuardTypes)) As String
        Dim strx As New System.Text.StringBuilder
        For Each ItemX As SystemEnums.EnumGuardTypes In L
            If strx.Length = 0 Then
                strx.Append(CInt(ItemX).ToString)
            Else
                strx.Append(",").Append(CInt(ItemX).ToString)
            End If
        Next
        Return strx.ToString
    End Function
    ''' <summary>
    ''' Returns the first row whose _DBColName equals _TargetValue, or adds a new row with only that
    ''' column set and returns it, so repeated calls for one value reuse one row. The filter is a
    ''' DataTable.Select expression, so the column name must be valid there.
    ''' </summary>
    Private Shared Function GetOrCreate_TableRow(ByVal _TblData As DataTable, ByVal _TargetValue As Integer, ByVal _DBColName As String) As DataRow
        Dim RowsX As DataRow() = _TblData.Select(_DBColName & "=" & _TargetValue)
        Dim RowX As DataRow
        If RowsX.Length > 0 Then
            ' When several rows share the value, only the first match is used.
            RowX = RowsX.GetValue(0)
        Else
            ' The new row is added to the table at once, so later Select calls find it, and it
            ' stays in Added state until AcceptChanges.
            RowX = _TblData.NewRow
            RowX(_DBColName) = _TargetValue
            _TblData.Rows.Add(RowX)
        End If
        Return RowX
    End Function
    ''' <summary>
    ''' Appends the extra text to the Select expression after a space, so it must begin with "and";
    ''' for example column item, value 5 and "and store=2" gives "item=5 and store=2". A created row
    ''' gets only the key column, and the columns named in the extra filter keep their defaults
    ''' until the caller sets them.
    ''' </summary>
    Private Shared Function GetOrCreate_TableRow(ByVal _TblData As DataTable, ByVal _TargetValue As Integer, ByVal _DBColName As String, ByVal Additional_Filter_OnRowSelect_MustStartWithAnd As String) As DataRow
        Dim RowsX As DataRow() = _TblData.Select(_DBColName & "=" & _TargetValue & " " & Additional_Filter_OnRowSelect_MustStartWithAnd)
        Dim RowX As DataRow
        If RowsX.Length > 0 Then
            RowX = RowsX.GetValue(0)
        Else
            RowX = _TblData.NewRow
            RowX(_DBColName) = _TargetValue
            _TblData.Rows.Add(RowX)
        End If
        Return RowX
    End Function
    ''' <summary>
    ''' Replaces DBNull in writable Decimal, Integer, Double, Single and String columns with the
    ''' column DefaultValue, or with 0 or "" when that default is DBNull. Other column types and
    ''' read-only columns are left unchanged.
    ''' </summary>
    Shared Sub FlatDataTableToRemoveDBNull(ByVal _Tbl As DataTable, Optional ByVal _CallAceptChanges As Boolean = True)
        For Each CLX As DataColumn In _Tbl.Columns
            If Not CLX.ReadOnly Then
                ' Type names are compared as strings, so only these exact types match; for example
                ' Int64 or Int16 columns keep their nulls.
                Select Case CLX.DataType.ToString
                    Case GetType(Decimal).ToString, GetType(Integer).ToString, GetType(Double).ToString, GetType(Single).ToString
                        ' With Option Infer Off DefValX is an Object, and the column converts it
                        ' on assignment.
                        Dim DefValX = IIf(IsDBNull(CLX.DefaultValue), 0, CLX.DefaultValue)
                        For Each RowX As DataRow In _Tbl.Rows
                            If IsDBNull(RowX(CLX.ColumnName)) Then
                                RowX(CLX.ColumnName) = DefValX
                            End If
                        Next
                    Case GetType(String).ToString
                        Dim DefValX = IIf(IsDBNull(CLX.DefaultValue), "", CLX.DefaultValue)
                        For Each RowX As DataRow In _Tbl.Rows
                            If IsDBNull(RowX(CLX.ColumnName)) Then
                                RowX(CLX.ColumnName) = DefValX
                            End If
                        Next
                End Select
            End If
        Next
        ' By default the replacements are accepted so they are not seen as pending edits; pass
        ' False to keep row states for a later update.
        If _CallAceptChanges Then _Tbl.AcceptChanges()
    End Sub
    ''' <summary>
    ''' Returns True only for a SqlException whose Number is 2601, which SQL Server raises for a
    ''' duplicate key in a unique index. Any other exception, including one that wraps a
    ''' SqlException, gives False.
    ''' </summary>
    Public Shared Function IsException_UniqueIndexViolation(ByVal _Ex As Exception) As Boolean
        If TypeOf _Ex Is SqlClient.SqlException Then
            If DirectCast(_Ex, SqlClient.SqlException).Number = 2601 Then
                Return True
            End If
        End If
        Return False
    End Function
    ''' <summary>
    ''' Builds an in-memory table with one row per requested doc type, in list order, holding the
    ''' display name from GetDocname and the enum's integer value; a duplicate in the list gives a
    ''' duplicate row.
    ''' </summary>
    Public Shared Function GetDocTypes_NameSerial_DataTable(ByVal _DocTypes As List(Of SystemEnums.EnumDocTypes)) As DataTable
        Dim Tbl As New DataTable("D")
        With Tbl.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
        End With
        For Each docType As SystemEnums.EnumDocTypes In _DocTypes
            Dim docx As DataRow = Tbl.NewRow
            docx("name") = MC_Shared.SharedFunctions.GetDocname(docType, True)
            docx("serial") = CInt(docType)
            Tbl.Rows.Add(docx)
        Next
        ' Marks the rows Unchanged so the table looks like loaded data.
        Tbl.AcceptChanges()
        Return Tbl
    End Function
    ''' <summary>
    ''' Sums qtyout and price*qtyout per worker and item from ItemMoves_View between the two integer
    ''' dates, both ends included as BETWEEN does. Each zero filter is skipped, and on any failure
    ''' the error is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetItemsTransStatisticOverEmployees(ByVal _FromDate As Integer, ByVal _ToDate As Integer, _
                                                                    ByVal _Branch As Integer, ByVal _Store As Integer, _
                                                                    ByVal _SideCode As Integer, ByVal _worker As Integer, _
                                                                    ByVal _ItemCode As Integer, ByVal _ItemSupplier As Integer, _
                                                                    ByVal _ItemMainGroup As Integer, ByVal _ItemSubGroup As Integer, _
                                                                    ByVal _DocTypes As List(Of Integer)) As DataTable
        Using ConX As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim StrX As New Text.StringBuilder("select sum(qtyout) as SalesQty,SUM(price*qtyout) as SalesValue,worker,itemcode from ItemMoves_View")
                With StrX
                    ' The integer dates are written into the text directly as numbers.
                    .Append(" where movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate)
                    ' The branch filter limits store through the stores table; if _Store is also
                    ' set, both conditions apply.
                    If _Branch <> 0 Then .Append(" and store in (select serial from stores where branch=").Append(_Branch).Append(")")
                    If _Store <> 0 Then .Append(" and store=").Append(_Store)
                    If _SideCode <> 0 Then .Append(" and DocumentSideCode=").Append(_SideCode)
                    If _ItemCode <> 0 Then .Append(" and itemcode=").Append(_ItemCode)
                    If _ItemMainGroup <> 0 Then .Append(" and ItemMainGroup=").Append(_ItemMainGroup)
                    If _ItemSubGroup <> 0 Then .Append(" and itemsubgroup=").Append(_ItemSubGroup)
                    If _ItemSupplier <> 0 Then .Append(" and itemsupplier=").Append(_ItemSupplier)
                    If _worker <> 0 Then .Append(" and worker=").Append(_worker)
                    ' An empty list means all doc types; the list itself must not be Nothing
                    ' because Count is read.
                    If _DocTypes.Count > 0 Then .Append(" and doctype in (").Append(GetListOfIntegersForSQL(_DocTypes)).Append(")")
                    ' Each result row is one worker and item pair; with no ORDER BY, the row order
                    ' is up to the server.
                    .Append(" group by worker,itemcode")
                End With
                Dim Tbl As New DataTable("D")
                ' Fill opens and closes the connection itself when it finds it closed.
                Using AdptX As New SqlClient.SqlDataAdapter(StrX.ToString, ConX)
                    AdptX.Fill(Tbl)
                End Using
                Return Tbl
            Catch ex As Exception
                Dim StrEx As String = ex.ToString & " :: @ReportsDB.GetItemsTransStatisticOverEmployees"
                LogError(StrEx)
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Lists documents with doctype 41 whose serial is not the basedocument of any document with
    ''' doctype 8 or 4. The list is optionally limited by movedate and duedate ranges and ordered by
    ''' movedate.
    ''' </summary>
    Shared Function GetUnInvoicedSalesOrdersReport(ByVal DocDateFilter As DataStructures.ObjDateFilter, _
                                                   ByVal DueDateFilter As DataStructures.ObjDateFilter) As DataTable
        Dim tblx As New DataTable("d")
        Using ConX As New SqlClient.SqlConnection(GetConStr)
            Try
                ' Each date filter is added only when its Enabled flag is set, and its bounds are
                ' concatenated into the text.
                Using dax As New SqlClient.SqlDataAdapter("select duedate,code,sidecode,movedate,amount,salestaxes,additions,discount,store from documents where doctype=" & 41 & " and serial not in (select basedocument from documents where doctype in (" & 8 & _
                                      "," & 4 & "))" & IIf(DocDateFilter.Enabled, " and movedate between " & DocDateFilter.FromDate & " and " & DocDateFilter.ToDate, "") & IIf(DueDateFilter.Enabled, " and duedate between " & DueDateFilter.FromDate & " and " & DueDateFilter.ToDate, "") & " order by movedate", ConX)
                    dax.Fill(tblx)
                End Using
            Catch ex As Exception
                Dim strex As String = ex.ToString & " :: reportsdb.GetUnInvoicedSalesOrdersReport"
                LogError(strex)
                ' On failure the error is logged, and Nothing then leaves through the same Return
                ' used on success.
                tblx = Nothing
            End Try
        End Using
        Return tblx
    End Function
    ''' <summary>
    ''' Gives per-client totals from cmoves for clients with status 1 within the date range, with
    ''' only the columns whose Show flag is set. It can add a name column from a client cache and
    ''' sort the default view by it.
    ''' </summary>
    Shared Function GetClientsActivityReport(ByVal _StartDate As Integer, ByVal _EndDate As Integer, ByVal _ClientType As Integer, _
                                             ByVal _CityCode As Integer, ByVal _AreaCode As Integer, _
                                             ByVal _BranchCode As Integer, ByVal _SalesMan As Integer, _
                                             ByVal _ShowSales As Boolean, ByVal _ShowPaymentsColumn As Boolean, ByVal _ShowDiscountColumn As Boolean, _
                                             ByVal _ShowReturnedColumn As Boolean, ByVal _ShowPreBalanceColumn As Boolean, ByVal _ShowClientNameColumn As Boolean, _
                                             Optional ByVal _ClientsCacheTBL As DataTable = Nothing, Optional ByVal _ShowAllSalesManSubAccounts As Boolean = False) As DataTable
        Dim tblx As New DataTable("d")
        Using ConX As New SqlClient.SqlConnection(GetConStr)
            ' Because of the inner join, clients with no cmoves in the range do not appear. ISNULL
            ' turns empty sums into 0, and PreBalance asks for the balance on @startx-1, so a
            ' start of 100 gives the balance on 99.
            Using CommandX As New SqlClient.SqlCommand("Select clients.serial" & IIf(_ShowPreBalanceColumn, ",dbo.GetClientBalanceOn(clients.serial,(@startx-1)) as PreBalance", "") & _
                                                       IIf(_ShowSales, ",isnull(sum(cmoves.invoices),0) as invoices", "") & _
                                                       IIf(_ShowDiscountColumn, ",isnull(sum(cmoves.discount),0) as discount", "") & _
                                                       IIf(_ShowPaymentsColumn, ",isnull(sum(cmoves.payments),0) as payments", "") & _
                                                       IIf(_ShowReturnedColumn, ",isnull(sum(cmoves.returned),0) as returned", "") & _
                                                       " from clients inner join cmoves on clients.serial=cmoves.client" & _
                                                       " where clients.status=1 and cmoves.movedate between @startx and @endx", ConX)
                With CommandX.Parameters
                    .AddWithValue("@startx", _StartDate)
                    .AddWithValue("@endx", _EndDate)
                    ' The user's branch restriction also allows rows with branch -1, and its value
                    ' is written into the text instead of passed as a parameter.
                    If UserBranchCode <> 0 Then
                        CommandX.CommandText &= " and clients.branch in (-1," & UserBranchCode & ")"
                    End If
                    If _CityCode <> 0 Then
                        CommandX.CommandText &= " and clients.city=@citycode"
                        .AddWithValue("@citycode", _CityCode)
                    End If
                    If _AreaCode <> 0 Then
                        ' Matches the chosen area and every area whose treecode starts with its
                        ' treecode, which is its whole subtree.
                        CommandX.CommandText &= " and clients.area in (Select serial from areas where treecode like (select treecode from areas where serial=@area) + '%')"
                        .AddWithValue("@area", _AreaCode)
                    End If
                    ' Matches a client when its own ctype or any related ctype in
                    ' View_ClientsRelatedCtypes lies in the chosen type's treecode subtree. The OR
                    ' is wrapped in parentheses so it joins the other conditions with AND.
                    If _ClientType <> 0 Then
                        Dim StrX As New System.Text.StringBuilder("")
                        With StrX
                            .Append(" and (")
                            .Append("(clients.ctype in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=@ctype) + '%'))")
                            .Append(" or ")
                            .Append("(")
                            .Append("clients.serial in (")
                            .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=@ctype) + '%'")
                            .Append(")")
                            .Append(")")
                            .Append(")")
                        End With
                        With CommandX
                            .CommandText &= StrX.ToString
                            ' One @ctype parameter serves both places it appears in the text.
                            .Parameters.AddWithValue("@ctype", _ClientType)
                        End With
                    End If
                    If _BranchCode <> 0 Then
                        CommandX.CommandText &= " and clients.branch=@branch"
                        .AddWithValue("@branch", _BranchCode)
                    End If
                    If _SalesMan <> 0 Then
                        ' With sub-accounts the filter takes the salesman's whole treecode
                        ' subtree, otherwise only an exact match; both forms use @salesman.
                        If _ShowAllSalesManSubAccounts Then
                            CommandX.CommandText &= " and clients.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=@salesman) + '%')"
                        Else
                            CommandX.CommandText &= " and clients.salesman=@salesman"
                        End If
                        .AddWithValue("@salesman", _SalesMan)
                    End If
                    ' The GROUP BY has to stay last, so any new WHERE condition must be appended
                    ' before this line.
                    CommandX.CommandText &= " group by clients.serial"
                End With
                Using AdptX As New SqlClient.SqlDataAdapter(CommandX)
                    Try
                        AdptX.Fill(tblx)
                        If _ShowClientNameColumn Then
                            ' The cache is loaded only when none was passed; because the parameter
                            ' is ByVal, the caller's variable is not changed.
                            If IsNothing(_ClientsCacheTBL) Then _ClientsCacheTBL = GetClientsTbl(DifferentialCache.EnumEncryptionMethod.SymmetricAlgorithm)
                            tblx.Columns.Add("name", GetType(String))
                            For Each rowx As DataRow In tblx.Rows
                                rowx("name") = GetDataBySerial(CInt(rowx("serial")), _ClientsCacheTBL, "name")
                            Next
                            tblx.AcceptChanges()
                            ' The sort applies only to DefaultView, and tblx.Rows keeps the query
                            ' order.
                            tblx.DefaultView.Sort = "name"
                        End If
                        Return tblx
                    Catch ex As Exception
                        ' Only errors from Fill and the name lookup reach this handler; Nothing is
                        ' returned if ThrowError returns.
                        ThrowError(ex.ToString & " :: MC_Shared.ReportsDB.GetClientsActivityReport")
                        Return Nothing
                    End Try
                End Using
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Totals price*qtyout per sidecode from itemtransview for one salesman, or for the salesman's
    ''' treecode subtree, between the dates. An empty doc type list means all types, and on failure
    ''' the error is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetSalesMan_TotalsSalesReport_PerClients(ByVal _FromDate As Integer, ByVal _ToDate As Integer, _
                                                                    ByVal _DocTypes As List(Of Int32), _
                                                                    ByVal _SalesMan As Integer, _
                                                                    ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Using ConX As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim DtTb As New DataTable("d")
                Using CommandX As New SqlClient.SqlCommand("select sidecode,sum(price*qtyout) as total from itemtransview where movedate between @startx and @endx" & IIf(_DocTypes.Count > 0, " and doctype in (" & GetSqlStringFromListOfObjects(_DocTypes) & ")", "") & _
                                                IIf(_ShowAllSalesMenSubAccounts, " and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & _SalesMan & ") + '%')", " and salesman=@salesman") & " group by sidecode", ConX)
                    With CommandX.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                        .AddWithValue("@salesman", _SalesMan)
                    End With
                    Using AdptX As New SqlClient.SqlDataAdapter(CommandX)
                        AdptX.Fill(DtTb)
                    End Using
                End Using
                Return DtTb
            Catch ex As Exception
                Dim Strx As String = ex.ToString & " :: @ReportsDB.GetSalesMan_TotalsSalesReport_PerClients"
                LogError(Strx)
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Builds one row per client with the ClientStatus.Client status that matches the filters. Each
    ''' row holds the opening balance, last payment date and amount, period invoices, discount,
    ''' payments and returned totals, net adjustments and the client name from the cache.
    ''' </summary>
    Shared Function GetAllClientsActivityReport_WithLastPaymentAnalysis(ByVal _FromDate As Integer, ByVal _ToDate As Integer, _
                                                                        ByVal _City As Integer, ByVal _Area As Integer, _
                                                                        ByVal _Ctype As Integer, ByVal _SalesMan As Integer, _
                                                                        ByVal _Branch As Integer, ByVal _ClientsCacheTBL As DataTable) As DataTable
        Using ConX As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim _Condition As New System.Text.StringBuilder
                With _Condition
                    ' The same condition text is used in all three queries so they cover the same
                    ' set of clients. Both _Branch and UserBranchCode append a branch test, so
                    ' when both are non-zero and differ, no client matches.
                    .Append(" where status=").Append(ClientStatus.Client)
                    If _Branch <> 0 Then .Append(" and branch=").Append(_Branch)
                    If UserBranchCode <> 0 Then .Append(" and branch=").Append(UserBranchCode)
                    If _City <> 0 Then .Append(" and city=").Append(_City)
                    If _Ctype <> 0 Then .Append(" and [ctype] in (Select serial from [ctypes] where treecode like (select treecode from [ctypes] where serial=").Append(_Ctype).Append(") + '%')")
                    If _Area <> 0 Then .Append(" and area in (Select serial from areas where treecode like (select treecode from areas where serial=").Append(_Area).Append(") + '%')")
                    If _SalesMan <> 0 Then .Append(" and salesman=").Append(_SalesMan)
                End With
                Dim StrX As New System.Text.StringBuilder
                With StrX
                    ' The opening balance is taken on the day before @startx. The last payment is
                    ' the latest non-adjustment move with non-zero payments dated strictly before
                    ' @endx, while the period totals include @endx.
                    .Append("select c.serial,dbo.GetClientBalanceOn(c.serial,@startx-1) as startb,(select MAX(movedate) from cmoves where client=c.serial and movedate<@endx and adjustment=0 and payments<>0) as lastpaymentdate,(select top 1 payments from cmoves where client=c.serial and payments<>0 and movedate<@endx and adjustment=0 order by movedate desc) as lastpayment from clients c").Append(_Condition).Append(";")
                    ' Sums payments, invoices, discount and returned over the non-adjustment moves
                    ' in the range, one row per client that has moves.
                    .Append("select client,isnull(SUM(payments),0) as p,isnull(SUM(invoices),0) as i,isnull(sum(discount),0) as d,isnull(SUM(returned),0) as r from cmoves where adjustment=0 and movedate between @startx and @endx").Append(" and client in (select serial from clients").Append(_Condition).Append(") group by client").Append(";")
                    ' Nets each client's adjustment moves as invoices minus discount, payments and
                    ' returned; for example 100, 10, 50 and 5 give 35.
                    .Append("select client,isnull(SUM(invoices-discount-payments-returned),0) as a from cmoves where adjustment<>0 and movedate between @startx and @endx").Append(" and client in (select serial from clients").Append(_Condition).Append(") group by client")
                End With
                Dim DsX As New DataSet("D")
                Using AdptX As New SqlClient.SqlDataAdapter(StrX.ToString, ConX)
                    With AdptX.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    ' A batch of three statements fills Tables(0), (1) and (2) in statement order,
                    ' and the merge below relies on that order.
                    AdptX.Fill(DsX)
                End Using
                ' Copying gives a separate table whose columns can be added and renamed without
                ' touching the DataSet.
                Dim Tbl As DataTable = DsX.Tables(0).Copy()
                With Tbl.Columns
                    .Add("name", GetType(String))
                    .Item("startb").ColumnName = "prebalance"
                    .Add("invoices", GetType(Decimal)).DefaultValue = 0
                    .Add("discount", GetType(Decimal)).DefaultValue = 0
                    .Add("payments", GetType(Decimal)).DefaultValue = 0
                    .Add("returned", GetType(Decimal)).DefaultValue = 0
                    .Add("adjustments", GetType(Decimal)).DefaultValue = 0
                    ' The column is typed Date, so the short date string set below is converted
                    ' back to a Date when it is stored.
                    .Add("lastpaymentdatestr", GetType(Date))
                End With
                For Each rowx As DataRow In Tbl.Rows
                    rowx("name") = GetDataBySerial(CInt(rowx("serial")), _ClientsCacheTBL, "name")
                    ' DataTable column lookup ignores case, so "LastPaymentDate" reaches the
                    ' lastpaymentdate column from the query.
                    If Not IsDBNull(rowx("LastPaymentDate")) Then
                        rowx("LastPaymentDatestr") = getdate(CInt(rowx("LastPaymentDate"))).ToShortDateString
                    End If
                    ' Re-filtering the view for each client finds that client's row; a client with
                    ' no moves in the range gets zeros.
                    With DsX.Tables(1).DefaultView
                        .RowFilter = "client=" & rowx("serial")
                        If .Count > 0 Then
                            rowx("invoices") = .Item(0)("i")
                            rowx("discount") = .Item(0)("d")
                            rowx("returned") = .Item(0)("r")
                            rowx("payments") = .Item(0)("p")
                        Else
                            rowx("invoices") = 0
                            rowx("discount") = 0
                            rowx("returned") = 0
                            rowx("payments") = 0
                        End If
                    End With
                    ' Adjustments are looked up the same way from the third result set, with 0
                    ' when the client has none.
                    With DsX.Tables(2).DefaultView
                        .RowFilter = "client=" & rowx("serial")
                        If .Count > 0 Then
                            rowx("adjustments") = .Item(0)("a")
                        Else
                            rowx("adjustments") = 0
                        End If
                    End With
                Next
                ' Accepts the merged values so the returned rows are all Unchanged.
                Tbl.AcceptChanges()
                Return Tbl
            Catch ex As Exception
                Dim strx As String = ex.ToString & " :: @ReportsDB.GetAllClientsActivityReport_WithLastPaymentAnalysis"
                LogError(strx)
                Return Nothing
            End Try
        End Using
    End Function

End Class
