' Builds and runs read-only SQL queries for sales reporting, each returning a DataTable named "d".
' The queries cover line-level sales and sales-return item moves, invoice due-date status,
' per-batch quantity and value totals, and daily client transaction totals. Each shared function
' builds its SELECT text from optional filters, where a zero or Nothing argument drops that
' filter, then fills the table through a SqlDataAdapter. Several filters share a tree pattern:
' treecode LIKE the chosen row's treecode plus '%' takes that row and every row whose treecode
' begins with it. On an exception each function reports the error text and returns Nothing.
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine


Partial Public Class ReportsDB


    ''' <summary>
    ''' Returns one row per item move on documents of the selected types, with qtyout reported as
    ''' qty. Client, salesman, store, item, area, city, client type and the user's branch narrow the
    ''' rows only when their arguments are nonzero.
    ''' </summary>
    Public Shared Function GetDetailedSalesofItemsReport(ByVal DateInterval As DataStructures.ObjRangeFilter, ByVal _StoreCode As Integer, ByVal _ClientCode As Integer, ByVal _SalesMan As Integer, ByVal _ItemCode As Integer, ByVal ShowSalesInvoice As Boolean, ByVal ShowInnerSales As Boolean, ByVal _Client_Ctype As Integer, ByVal _Client_Area As Integer, ByVal _Client_City As Integer, ByVal _ShowSideCode As Boolean, ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Using cn As New SqlClient.SqlConnection(GetConStr)
            ' The list is seeded with -1 so the "in (...)" clause stays valid SQL when both flags
            ' are false. For example, both flags true gives "-1,8,4".
            Dim _DocTypes As String = "-1"
            If ShowInnerSales Then
                _DocTypes &= "," & 8
            End If
            If ShowSalesInvoice Then
                _DocTypes &= "," & 4
            End If
            Try

                Dim WhereCond As New System.Text.StringBuilder("")
                ' For an Integer, Nothing is 0, so this block runs for any nonzero client type.
                If _Client_Ctype <> Nothing Then
                    With WhereCond
                        .Append(" and (")
                        ' First alternative: the document's client has its own ctype inside the
                        ' chosen type's treecode subtree.
                        .Append("(d.sidecode in (select serial from clients where [ctype] in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=").Append(_Client_Ctype).Append(") + '%')))")
                        .Append(" or ")
                        .Append("(")
                        .Append("d.sidecode in (")
                        ' Second alternative: the client appears in View_ClientsRelatedCtypes
                        ' under a treecode in the same subtree. A client matching either
                        ' alternative is kept.
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=").Append(_Client_Ctype).Append(") + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                    End With
                End If


                ' Filter values are concatenated directly into the SQL text, and the date range is
                ' inclusive at both ends through BETWEEN. The area filter takes the whole area
                ' subtree, while city is an exact match. With _ShowAllSalesMenSubAccounts, the
                ' salesman filter takes the salesman's whole treecode subtree instead of one
                ' serial. Ordering by movedate then move serial keeps moves of the same day in a
                ' fixed order. The sidecode column is added only when _ShowSideCode is set.
                Using da As New SqlClient.SqlDataAdapter("select i.movedate,i.itemcode,i.qtyout as qty,i.price,i.salestaxes,d.doctype,d.code as doccode" & IIf(_ShowSideCode, ",d.sidecode", "") & " from itemmoves i inner join documents d on d.serial=i.document where d.doctype in (" & _DocTypes & ")" & IIf(DateInterval.Enabled, " and i.movedate between " & DateInterval.FromValue & " and " & DateInterval.ToValue, "") & IIf(_StoreCode > 0, " and i.store= " & _StoreCode, "") & IIf(_ItemCode > 0, " and i.itemcode=" & _ItemCode, "") & IIf(_SalesMan > 0, IIf(_ShowAllSalesMenSubAccounts, " and d.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & _SalesMan & ") + '%')", " and d.salesman=" & _SalesMan), "") & IIf(_ClientCode > 0, " and d.sidecode=" & _ClientCode, "") & IIf(_Client_Area = 0, "", " and d.sidecode in (select serial from clients where area in (Select serial from areas where treecode like (select treecode from areas where serial=" & _Client_Area & ") + '%'))") & IIf(_Client_City = 0, "", " and d.sidecode in (select serial from clients where [city]=" & _Client_City & ")") & IIf(UserBranchCode = 0, "", " and d.sidecode in (select serial from clients where branch=" & UserBranchCode & ")") & WhereCond.ToString & " order by i.movedate,i.serial", cn)
                    Dim dt As New DataTable("d")
                    ' Fill opens the closed connection for the query and closes it again, so the
                    ' outer Using only has to dispose it.
                    da.Fill(dt)
                    Return dt
                End Using

            Catch ex As Exception
                ThrowError(ex.ToString & " :: @GetDetailsSalesofITemsReport")
                ' Reached only if ThrowError returns normally; the caller then receives Nothing.
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Return-side counterpart of the sales query, limited to the Sales_Return document type and
    ''' reporting qtyin as qty.
    ''' </summary>
    Public Shared Function GetDetailedReturnofSalesofItemsReport(ByVal DateInterval As DataStructures.ObjRangeFilter, ByVal StoreCode As Integer, ByVal ClientCode As Integer, ByVal _SalesMan As Integer, ByVal ItemCode As Integer, ByVal _Client_Ctype As Integer, ByVal _Client_Area As Integer, ByVal _Client_City As Integer, ByVal _ShowSideCode As Boolean, ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Using cn As New SqlClient.SqlConnection(GetConStr)
            Try

                Dim WhereCond As New System.Text.StringBuilder("")
                If _Client_Ctype <> Nothing Then
                    With WhereCond
                        .Append(" and (")
                        .Append("(d.sidecode in (select serial from clients where [ctype] in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=").Append(_Client_Ctype).Append(") + '%')))")
                        .Append(" or ")
                        .Append("(")
                        .Append("d.sidecode in (")
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=").Append(_Client_Ctype).Append(") + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                    End With
                End If

                ' This differs from the sales query in two ways. Area is matched exactly against
                ' clients.area rather than through the area tree. The branch condition also comes
                ' before area and city, which does not change the result because all conditions
                ' are ANDed.
                Using da As New SqlClient.SqlDataAdapter("select i.movedate,i.itemcode,i.qtyin as qty,i.price,i.salestaxes,d.doctype,d.code as doccode" & IIf(_ShowSideCode, ",d.sidecode", "") & " from itemmoves i inner join documents d on d.serial=i.document where d.doctype=" & SystemEnums.EnumDocTypes.Sales_Return & IIf(DateInterval.Enabled, " and i.movedate between " & DateInterval.FromValue & " and " & DateInterval.ToValue, "") & IIf(StoreCode > 0, " and i.store= " & StoreCode, "") & IIf(ItemCode > 0, " and i.itemcode=" & ItemCode, "") & IIf(_SalesMan > 0, IIf(_ShowAllSalesMenSubAccounts, " and d.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & _SalesMan & ") + '%')", " and d.salesman=" & _SalesMan), "") & IIf(ClientCode > 0, " and d.sidecode=" & ClientCode, "") & IIf(UserBranchCode = 0, "", " and d.sidecode in (select serial from clients where branch=" & UserBranchCode & ")") & IIf(_Client_Area = 0, "", " and d.sidecode in (select serial from clients where [area]=" & _Client_Area & ")") & IIf(_Client_City = 0, "", " and d.sidecode in (select serial from clients where [city]=" & _Client_City & ")") & WhereCond.ToString & " order by i.movedate,i.serial", cn)
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using


            Catch ex As Exception
                ThrowError(ex.ToString & " :: @GetDetailedReturnofSalesofItemsReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Variant that filters by the salesman assigned to the client record (c.salesman) rather than
    ''' the salesman on the document.
    ''' </summary>
    Public Shared Function GetDetailedReturnofSalesofItemsReport_Based_On_SalesMen_Clients(ByVal DateInterval As DataStructures.ObjRangeFilter, ByVal StoreCode As Integer, ByVal ClientCode As Integer, ByVal _SalesMan As Integer, ByVal ItemCode As Integer, ByVal _Client_Ctype As Integer, ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Using cn As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The inner join to clients drops any return whose sidecode has no client row.
                ' Here the client type is an exact ctype match, with no tree or related-type
                ' lookup and no branch, area or city filter.
                Using da As New SqlClient.SqlDataAdapter("select i.movedate,i.itemcode,i.qtyin as qty,i.price,i.salestaxes,d.doctype,d.code as doccode from (itemmoves i inner join documents d on d.serial=i.document) inner join clients c on d.sidecode=c.serial where d.doctype=" & SystemEnums.EnumDocTypes.Sales_Return & IIf(DateInterval.Enabled, " and i.movedate between " & DateInterval.FromValue & " and " & DateInterval.ToValue, "") & IIf(StoreCode > 0, " and i.store= " & StoreCode, "") & IIf(ItemCode > 0, " and i.itemcode=" & ItemCode, "") & IIf(_SalesMan > 0, IIf(_ShowAllSalesMenSubAccounts, " and c.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & _SalesMan & ") + '%')", " and c.salesman=" & _SalesMan), "") & IIf(ClientCode > 0, " and d.sidecode=" & ClientCode, "") & IIf(_Client_Ctype = 0, "", " and d.sidecode in (select serial from clients where [ctype]=" & _Client_Ctype & ")") & " order by i.movedate,i.serial", cn)
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using

            Catch ex As Exception
                ' Errors here go to LogError rather than ThrowError; the caller gets Nothing
                ' either way.
                LogError(ex.ToString & " :: @GetDetailedReturnofSalesofItemsReport_Based_On_SalesMen_Clients")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists documents with their net value and the payments, returns and discounts reported by the
    ''' dbo functions. Optional columns and filters are switched on by the flags and nonzero
    ''' arguments, and rows are ordered by due date.
    ''' </summary>
    Public Shared Function GetDetailedSalesDocumentsDueDateSituationReport(ByVal _InvoiceDateFilter As DataStructures.ObjRangeFilter, ByVal _DueDateFilter As DataStructures.ObjRangeFilter, ByVal _Client As Integer, ByVal _SalesMan As Integer, ByVal _ShowPaidInvoices As Boolean, ByVal _Doctypes As List(Of Integer), ByVal _ShowSalesManColumn As Boolean, ByVal _ShowSideCodeColumn As Boolean, ByVal _ShowOverDueOnly As Boolean, ByVal _CoinFilter As OptionalParameters.OptionalInteger, ByVal _ShowCoinDetails As Boolean, ByVal _ShowDocumentSerial As Boolean, ByVal _DocSerial As Integer, ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Try
            ' Net is amount plus sales taxes plus additions minus discount. For example, 100 + 14
            ' + 5 - 10 gives 109.
            Dim sqlText As New System.Text.StringBuilder("select doctype,code,movedate,duedate,(amount+salestaxes+additions-discount) as net,dbo.getinvoicepayment(serial) as payments,dbo.getinvoicereturn(serial) as returns,dbo.getinvoicediscount(serial) as discounts")
            With sqlText
                If _ShowSideCodeColumn Then
                    .Append(",sidecode")
                End If
                If _ShowSalesManColumn Then
                    .Append(",salesman")
                End If
                If _ShowCoinDetails Then
                    .Append(",coin,coinrate")
                End If
                If _ShowDocumentSerial Then
                    .Append(",serial")
                End If
                ' The always-present "serial<>0" condition lets every later filter begin with "
                ' and " without tracking whether a WHERE clause has already started.
                .Append(" from documents where serial<>0")
                If _InvoiceDateFilter.Enabled Then
                    ' Range bounds are converted to Int32 before being written, so the date
                    ' columns are compared as integers.
                    .Append(" and movedate between ").Append(Convert.ToInt32(_InvoiceDateFilter.FromValue)).Append(" and ").Append(Convert.ToInt32(_InvoiceDateFilter.ToValue))
                End If
                If _DueDateFilter.Enabled Then
                    .Append(" and duedate between ").Append(Convert.ToInt32(_DueDateFilter.FromValue)).Append(" and ").Append(Convert.ToInt32(_DueDateFilter.ToValue))
                End If
                ' Client and salesman filters apply only when nonzero, since Nothing equals 0 for
                ' Integer.
                If _Client <> Nothing Then
                    .Append(" and sidecode=").Append(_Client)
                End If
                If _SalesMan <> Nothing Then
                    If _ShowAllSalesMenSubAccounts Then
                        .Append(" and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=").Append(_SalesMan).Append(") + '%')")
                    Else
                        .Append(" and salesman=").Append(_SalesMan)
                    End If

                End If
                If _ShowPaidInvoices = False Then
                    ' Hiding paid invoices keeps documents whose unpaid amount from
                    ' dbo.getinvoiceunpaid exceeds 0.05. A remainder of 0.05 or less counts as
                    ' paid.
                    .Append(" and dbo.getinvoiceunpaid(serial) > 0.05")
                End If
                ' An empty list applies no type filter, so every document type is returned.
                If _Doctypes.Count > 0 Then
                    .Append(" and doctype in (").Append(Softex_Library_Variables_and_Routines.GetListOfIntegersForSQL(_Doctypes)).Append(")")
                End If
                If _ShowOverDueOnly Then
                    ' Comparison is strict, so a document due exactly on the converted current
                    ' date is not counted as overdue.
                    .Append(" and duedate<dbo.gdatex(GETDATE())")
                End If
                If _CoinFilter.Enabled Then
                    .Append(" and coin=").Append(_CoinFilter.Value.ToString)
                End If
                If _DocSerial <> 0 Then
                    .Append(" and serial=").Append(_DocSerial)
                End If
                If UserBranchCode <> Nothing Then
                    ' With a branch set, documents whose salesman belongs to branch -1 are kept as
                    ' well as those in the user's branch.
                    .Append(" and salesman in (select serial from salesmen where branch in (-1,").Append(UserBranchCode).Append("))")
                End If
                .Append(" order by duedate")
            End With
            Dim dt As New DataTable("d")
            ' The adapter receives a connection string rather than a connection, so it creates and
            ' disposes its own connection during Fill.
            Using da As New SqlDataAdapter(sqlText.ToString, GetConStr)
                da.Fill(dt)
            End Using
            Return dt
        Catch ex As Exception
            Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @reportsdb.GetDetailedSalesDocumentsDueDateSituationReport")
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Groups item moves in the FromDate..ToDate range by batch number, giving period quantities
    ''' and values in and out plus opening totals from earlier moves. Values are quantity times move
    ''' price.
    ''' </summary>
    Public Shared Function GetProfit_AllBatches_WithinDate(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal DocTypes As List(Of Integer), ByVal SideCode As Integer, ByVal Store As Integer, ByVal ItemsBySupplier As Integer, ByVal ItemsByMainGroup As Integer, ByVal ItemsBySubGroup As Integer, ByVal Document As Integer, ByVal ItemCode As Integer, ByVal CC As Integer, ByVal Activity As Integer, Optional ByVal StoresList As List(Of Integer) = Nothing, Optional ByVal MainGroupsList As List(Of Integer) = Nothing, Optional ByVal SubGroupsList As List(Of Integer) = Nothing, Optional ByVal BatchNo As String = "", Optional ByVal BaseDocument As Integer = Nothing) As DataTable
        Dim dt As New DataTable("d")
        ' The four opening-total subqueries match only on batchno and movedate before @startx.
        ' Store, document, item and group filters therefore do not narrow them, though they still
        ' only appear for batches with a move that passes those filters. ISNULL turns a batch with
        ' no earlier moves into 0. Moves with equal qtyin and qtyout are excluded from the period
        ' sums.
        Dim sql As New StringBuilder("select i.batchno,SUM(i.qtyin) as qtyin,SUM(qtyin*price) as valuein,SUM(qtyout*price) as valueout,SUM(i.qtyout) as qtyout,isnull((select SUM(qtyin) from itemmoves i2 where i2.batchno=i.batchno and i2.movedate<@startx),0) as totalstartqtyin,isnull((select SUM(qtyout) from itemmoves i2 where i2.batchno=i.batchno and i2.movedate<@startx),0) as totalstartqtyout,isnull((select SUM(qtyin*price) from itemmoves i2 where i2.batchno=i.batchno and i2.movedate<@startx),0) as totalstartvaluein,isnull((select SUM(qtyout*price) from itemmoves i2 where i2.batchno=i.batchno and i2.movedate<@startx),0) as totalstartvalueout from itemmoves i inner join documents d on d.serial=i.document inner join items on items.serial=i.itemcode where i.qtyin<>i.qtyout and i.movedate between @startx and @endx")
        With sql
            ' List filters and their single-value counterparts below can both apply. Since they
            ' are ANDed, a row must satisfy both.
            If Not IsNothing(StoresList) Then
                .Append(" and i.store in (" & Softex_Library_Variables_and_Routines.GetListOfIntegersForSQL(StoresList) & ")")
            End If
            If Not IsNothing(MainGroupsList) Then
                .Append(" and items.maingroup in (" & Softex_Library_Variables_and_Routines.GetListOfIntegersForSQL(MainGroupsList) & ")")
            End If
            If Not IsNothing(SubGroupsList) Then
                .Append(" and items.subgroup in (" & Softex_Library_Variables_and_Routines.GetListOfIntegersForSQL(SubGroupsList) & ")")
            End If
            ' The batch filter is parameterised, and the same trimmed-length test below decides
            ' whether @batchno is added. The two checks must stay identical or the query will name
            ' a missing parameter.
            If BatchNo.Trim.Length > 0 Then
                .Append(" and i.batchno=@batchno")
            End If
            ' Document types are joined by hand. For example, [4, 8] gives " and d.doctype
            ' in(4,8)"; an empty list adds no type filter.
            If DocTypes.Count > 0 Then
                .Append(" and d.doctype in(")
                Dim first As Boolean = True
                For Each _doctype As Integer In DocTypes
                    If first Then
                        first = False
                    Else
                        .Append(",")
                    End If
                    .Append(_doctype)
                Next
                .Append(")")
            End If
            ' BaseDocument defaults to Nothing, which is 0 for Integer, so the base-document
            ' filter applies only when a nonzero document is given.
            If BaseDocument <> 0 Then
                .Append(" and d.basedocument=").Append(BaseDocument)
            End If
            If CC <> Nothing Then
                .Append(" and d.cc=").Append(CC)
            End If
            If Activity <> Nothing Then
                .Append(" and d.activity=").Append(Activity)
            End If
            If SideCode <> Nothing Then
                .Append(" and d.sidecode=").Append(SideCode)
            End If
            If Store <> Nothing Then
                .Append(" and i.store=").Append(Store)
            End If
            If ItemCode > 0 Then
                .Append(" and i.itemcode=").Append(ItemCode)
            End If
            If ItemsBySupplier > 0 Then
                .Append(" and items.supplier=").Append(ItemsBySupplier)
            End If
            If ItemsByMainGroup > 0 Then
                .Append(" and items.maingroup=").Append(ItemsByMainGroup)
            End If
            If ItemsBySubGroup > 0 Then
                .Append(" and items.subgroup=").Append(ItemsBySubGroup)
            End If
            .Append(" group by i.batchno")
        End With
        ' The SQL text is complete before the connection is created; only @startx, @endx and
        ' optionally @batchno are bound as parameters.
        Using cn As New SqlConnection(GetConStr)
            Try
                Using da As New SqlDataAdapter(sql.ToString, cn)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If BatchNo.Trim.Length > 0 Then
                            .AddWithValue("@batchno", BatchNo)
                        End If
                    End With
                    da.Fill(dt)
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " Source:: ReportsDB.GetProfit_AllBatches_WithinDate")
                ' On failure the function still returns normally, but with Nothing instead of a
                ' table.
                dt = Nothing
            Finally
                ' Runs whether Fill succeeded or failed and only empties the builder; the returned
                ' table is unaffected.
                sql.Length = 0
            End Try

        End Using

        Return dt
    End Function

    ''' <summary>
    ''' Sums cmoves per day in the inclusive date range into sales, returned, discount and payments
    ''' columns, with ISNULL turning an all-null sum into 0.
    ''' </summary>
    Public Shared Function GetClientsTotalTransactionsDailyStats_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, Optional ByVal _ConnStr As String = "") As DataTable
        ' IIf evaluates both branches, so GetConStr is called even when a non-blank _ConnStr is
        ' used as the connection string.
        Using cn As New SqlConnection(IIf(_ConnStr.Trim.Length = 0, GetConStr, _ConnStr))
            Try
                ' Grouping by movedate gives one row per day that has cmoves rows; days without
                ' moves do not appear. No ORDER BY is given, so row order is left to the server.
                Using da As New SqlDataAdapter("select movedate,isnull(sum(invoices),0) as sales,isnull(sum(returned),0) as returned,isnull(SUM(discount),0) as discount,isnull(SUM(payments),0) as payments  from cmoves where movedate between @startx and @endx group by movedate", cn)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @MC_Shared.Reportsdb.GetClientsTotalTransactionsDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
End Class
