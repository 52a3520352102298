' Builds the data tables behind the supplier and purchase-document reports by composing SQL text
' against the suppmoves, suppliers and documents tables (plus a documents view and database
' functions) and filling ADO.NET DataTables. Each shared function chooses its columns and WHERE
' clauses from its flags, fills a table named "d" and returns it. Dates are integers compared
' directly in SQL, and ranges use BETWEEN, so both ends are inclusive. On any exception a function
' logs the error text tagged with its own name and returns Nothing, so callers must check for
' Nothing before using the result.
Imports SoftexEngine
Imports SoftexEngine.OptionalParameters

Partial Public Class ReportsDB

#Region "Suppliers"

    ''' <summary>
    ''' Produces a running balance per day: the first row holds the balance of all moves up to and
    ''' including _FromDate, then one row for each later day through _ToDate. Example:
    ''' _FromDate=100, _ToDate=102, opening balance 500, net moves of +30 on day 101 and none on 102
    ''' give rows (100,500), (101,530), (102,530).
    ''' </summary>
    Public Shared Function GetSuppliersBalancesDailyStats_DataTable(_FromDate As Integer, _ToDate As Integer, Optional _Supplier As Integer = 0, Optional _ConnStr As String = "") As DataTable
        ' IIf is an ordinary function, so GetConStr() is evaluated even when a connection string
        ' is supplied; a blank or whitespace-only _ConnStr falls back to it.
        Using _Connection As New SqlClient.SqlConnection(IIf(_ConnStr.Trim.Length = 0, GetConStr(), _ConnStr))
            Try
                Dim _ResultsDatatable As New DataTable("d")
                With _ResultsDatatable.Columns
                    .Add("movedate", GetType(Integer))
                    .Add("amount", GetType(Decimal))
                End With


                ' Balance is invoices minus payments, discount and returned, over suppliers with
                ' status 1 only; when UserBranchCode is set, suppliers of that branch or of branch
                ' -1 are included. The isnull around the aggregate guarantees one non-null row
                ' even when nothing matches.
                Using _dataAdapter As New SqlClient.SqlDataAdapter("select isnull(sum(sm.invoices-sm.payments-sm.discount-sm.returned),0) from suppmoves sm inner join Suppliers on sm.Supplier=Suppliers.serial where Suppliers.status=" & 1 & " and sm.movedate<=@startx" & IIf(_Supplier = 0, "", " and sm.Supplier=" & _Supplier) & IIf(UserBranchCode <> 0, " and suppliers.branch in (-1," & UserBranchCode & ")", ""), _Connection)
                    ' @endx is not used by the opening query but is bound now because the second
                    ' query reuses this same command and its parameter collection.
                    With _dataAdapter.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With

                    Dim _balance As Decimal = 0
                    Using _openBalance As New DataTable("t")
                        _dataAdapter.Fill(_openBalance)
                        ' Reading Rows(0) depends on the aggregate query always returning exactly
                        ' one row.
                        _balance = _openBalance.Rows(0).Item(0)

                        _ResultsDatatable.Rows.Add(_FromDate, _balance)

                    End Using

                    Using _MovesDate As New DataTable("d")
                        ' Reuses the adapter with new text; starting at @startx + 1 keeps the
                        ' first day out, since its moves are already folded into the opening
                        ' balance. Grouping by movedate yields at most one row per day.
                        _dataAdapter.SelectCommand.CommandText = "select movedate,isnull(sum(sm.invoices-sm.payments-sm.discount-sm.returned),0) as b from suppmoves sm inner join Suppliers on sm.Supplier=Suppliers.serial where Suppliers.status=" & 1 & " and sm.movedate between (@startx + 1) and @endx" & IIf(_Supplier = 0, "", " and sm.Supplier=" & _Supplier) & IIf(UserBranchCode <> 0, " and suppliers.branch in (-1," & UserBranchCode & ")", "") & " group by sm.movedate"
                        _dataAdapter.Fill(_MovesDate)

                        Dim _query As String

                        ' Walks every day in the range, so days without moves repeat the previous
                        ' balance; if _ToDate is not after _FromDate the loop does not run and
                        ' only the opening row is returned.
                        For i As Integer = _FromDate + 1 To _ToDate
                            _query = "movedate=" & i

                            ' Checking for a matching row first means Compute is only asked for a
                            ' sum when the day actually has moves.
                            If _MovesDate.Select(_query).Length > 0 Then
                                _balance += _MovesDate.Compute("sum(b)", _query)
                            End If

                            _ResultsDatatable.Rows.Add(i, _balance)
                        Next

                        ' Marks all added rows as unchanged, so the returned table carries no
                        ' pending row states.
                        _ResultsDatatable.AcceptChanges()
                    End Using


                    Return _ResultsDatatable
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @MC_Shared.Reportsdb.GetSuppliersBalancesDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns raw supplier moves in the date range ordered by date then serial, even when the
    ''' serial column is not selected. The _Show flags add columns; the _Filter flags are ANDed, so
    ''' setting two of them keeps only moves where both amounts are nonzero.
    ''' </summary>
    Public Shared Function GetSuppmovesDataTable(_FromDate As Integer, _ToDate As Integer, _supplier As OptionalInteger, _ShowInvoices As Boolean, _ShowPayments As Boolean, _ShowDiscount As Boolean, _ShowReturned As Boolean, _ShowsupplierCodeColumn As Boolean, _ShowCMoveSerialColumn As Boolean, _ShowCoinColumns As Boolean, _FilterForPayments As Boolean, _FilterForDiscount As Boolean, _FilterForInvoices As Boolean, _FilterForReturns As Boolean) As DataTable
        Using _Connection As New SqlClient.SqlConnection(GetConStr())
            Try
                Dim _sql As New Text.StringBuilder("select movedate,movetext")
                With _sql
                    If _ShowInvoices = True Then
                        .Append(",invoices")
                    End If
                    If _ShowPayments = True Then
                        .Append(",payments")
                    End If
                    If _ShowDiscount = True Then
                        .Append(",discount")
                    End If
                    If _ShowReturned = True Then
                        .Append(",returned")
                    End If
                    If _ShowsupplierCodeColumn = True Then
                        .Append(",supplier")
                    End If
                    If _ShowCMoveSerialColumn = True Then
                        .Append(",serial")
                    End If
                    If _ShowCoinColumns = True Then
                        .Append(",coin,coinrate")
                    End If
                    .Append(" from suppmoves where movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate)


                    ' Supplier filter applies only when the optional value is enabled; otherwise
                    ' moves of all suppliers are returned.
                    If _supplier.Enabled Then
                        .Append(" and supplier=").Append(_supplier.Value)
                    End If
                    If _FilterForDiscount Then
                        .Append(" and discount<>0")
                    End If
                    If _FilterForInvoices Then
                        .Append(" and invoices<>0")
                    End If
                    If _FilterForPayments Then
                        .Append(" and payments<>0")
                    End If
                    If _FilterForReturns Then
                        .Append(" and returned<>0")
                    End If
                    .Append(" order by movedate,serial")
                End With


                Using _dataAdapter As New SqlClient.SqlDataAdapter(_sql.ToString, _Connection)
                    Dim _Datatable As New DataTable("d")
                    _dataAdapter.Fill(_Datatable)

                    Return _Datatable
                End Using

            Catch ex As Exception
                LogError(ex.ToString & " :: @ ReportsDB.GetSuppmovesDataTable")
                Return Nothing
            End Try
        End Using
    End Function

#Region "Supplier x Purchase Order x Delivery"


    ''' <summary>
    ''' Lists documents of doctype 40 in the date range and, per flag, adds correlated subqueries
    ''' over documents whose basedocument is that document. The date bounds and supplier are bound
    ''' as SQL parameters here rather than concatenated.
    ''' </summary>
    Public Shared Function GetSuppliers_PurchasingOrders_DeliveryRates_DataTable(_FromDate As Integer, _ToDate As Integer, Optional _Supplier As Integer = 0, Optional _ShowFirstDeliver As Boolean = False, Optional _ShowLastDelivery As Boolean = False, Optional _ShowOrderITemsTotalCount As Boolean = False, Optional _ShowDeliveredItemsTotalCount As Boolean = False) As DataTable

        Using _Connection As New SqlClient.SqlConnection(GetConStr())
            Try
                Dim _sql As New Text.StringBuilder("select d.code,d.movedate,d.store,d.amount")


                ' Concatenation yields the text "0,2,7", used in each subquery's doctype IN list.
                Dim _IngnoredDocLevelType As String = 0 & "," & 2 & "," & 7

                With _sql
                    'add suppliers column if no supplier has been specified to the query
                    If _Supplier = 0 Then
                        ' With a single supplier every row would carry the same sidecode, so the
                        ' column is only added when all suppliers are listed.
                        .Append(",d.sidecode")
                    End If

                    'show the first delivery
                    If _ShowFirstDeliver Then
                        ' Earliest movedate among item moves of the linked documents where qtyin
                        ' differs from qtyout; MIN over no rows gives NULL, so orders with no such
                        ' moves show an empty value.
                        .Append(",(select min(im2.movedate) from documents  d2 inner join itemmoves im2 on im2.document=d2.serial where d2.doctype in (").Append(_IngnoredDocLevelType).Append(") and d2.basedocument=d.serial and im2.qtyin<>im2.qtyout) as Firstdelivery")
                    End If


                    'show the last delivery
                    If _ShowLastDelivery Then
                        .Append(",(select max(im2.movedate) from documents d2 inner join itemmoves im2 on im2.document=d2.serial where d2.doctype in (").Append(_IngnoredDocLevelType).Append(") and d2.basedocument=d.serial and im2.qtyin<>im2.qtyout) as LastDelivery")
                    End If


                    'Ordered Items Total Count
                    If _ShowOrderITemsTotalCount Then
                        ' Counts ordered quantity from the docs lines of the document itself,
                        ' since d2.serial=d.serial joins the row back to its own document.
                        .Append(",(select sum(im2.qty) from documents  d2 inner join docs im2 on im2.document=d2.serial where d2.doctype=").Append(40).Append(" and d2.serial=d.serial) as itemscount")
                    End If
                    'Delivered Items Total Count
                    If _ShowDeliveredItemsTotalCount Then
                        ' Sums qtyin from the same linked item moves as the first/last delivery
                        ' columns, so it can be compared with itemscount to see how much of the
                        ' order has arrived.
                        .Append(",(select sum(im2.qtyin) from documents  d2 inner join itemmoves im2 on im2.document=d2.serial where d2.doctype in (").Append(_IngnoredDocLevelType).Append(") and d2.basedocument=d.serial and im2.qtyin<>im2.qtyout) as deliveredcount")
                    End If

                    .Append(" from documents d where d.doctype=").Append(40).Append(" and d.movedate between @startx and @endx")

                    'filter for a specific supplier
                    If _Supplier <> 0 Then
                        ' The @supplier parameter is added below only under the same condition,
                        ' keeping query text and parameters in step.
                        .Append(" and d.sidecode=@supplier")
                    End If
                End With

                Dim _Datatable As New DataTable("d")

                Using _command As New SqlClient.SqlCommand(_sql.ToString, _Connection)
                    With _command.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                        If _Supplier <> 0 Then
                            .AddWithValue("@supplier", _Supplier)
                        End If
                    End With

                    Using _dataAdapter As New SqlClient.SqlDataAdapter(_command)
                        _dataAdapter.Fill(_Datatable)

                        Return _Datatable
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ Reportsdb.GetSuppliers_PurchasingOrders_DeliveryRates_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

#End Region

    ''' <summary>
    ''' Returns the data of the detailed purchases documents breakdown report
    ''' </summary>
    ''' <param name="_InvoiceDateFilter">Documents Date Criteria</param>
    ''' <param name="_DueDateFilter">Documents Due Date Criteria</param>
    ''' <param name="_Supplier">Filter for a specific suppleir</param>
    ''' <param name="_Doctypes">Affected Doctypes. Must be a list of Integers</param>
    Public Shared Function GetDetailedPurchasesDocumentsDueDateSituationReport(_InvoiceDateFilter As ObjRangeFilter, _DueDateFilter As ObjRangeFilter, _Supplier As Integer, _ShowPaidInvoices As Boolean, _Doctypes As List(Of Integer), _ShowSideCodeColumn As Boolean, _ShowOverDueOnly As Boolean,
                                                                          _CoinFilter As OptionalInteger, _ShowCoinDetails As Boolean, _ShowDocumentSerial As Boolean, Optional _TopN As Integer = 0, Optional _SpecificDocSerial As Integer = 0) As DataTable
        ' Net is amount plus salestaxes and additions minus discount; payments and discounts are
        ' summed from suppmoves linked by document, returns from suppmoves linked by sourcedoc,
        ' each wrapped in isnull so documents without moves show 0.
        Try
            Dim _Query As New Text.StringBuilder("select")
            With _Query
                ' With _TopN set, the ordering below becomes descending, so e.g. _TopN=5 returns
                ' the five documents with the latest due dates.
                If _TopN > 0 Then
                    .Append(" top ").Append(_TopN)
                End If
                .Append(" doctype,code,movedate,duedate,(amount+salestaxes+additions-discount) as net" &
                        ",(select isnull(sum(s.payments),0) from suppmoves s where s.document=documents.serial) as payments" &
                        ",(select isnull(sum(s.returned),0) from suppmoves s where s.sourcedoc=documents.serial) as returns" &
                        ",(select isnull(sum(s.discount),0) from suppmoves s where s.document=documents.serial) as discounts")

                If _ShowSideCodeColumn Then
                    .Append(",sidecode")
                End If

                If _ShowCoinDetails Then
                    .Append(",coin,coinrate")
                End If

                If _ShowDocumentSerial Then
                    .Append(",serial")
                End If

                ' The always-present serial<>0 condition lets every following filter start with "
                ' and".
                .Append(" from documents where serial<>0")

                If _InvoiceDateFilter.Enabled Then
                    ' Range bounds are converted with CInt, so the filter values must be
                    ' convertible to integers or the conversion throws and Nothing is returned.
                    .Append(" and movedate between ").Append(CInt(_InvoiceDateFilter.FromValue)).Append(" and ").Append(CInt(_InvoiceDateFilter.ToValue))
                End If

                If _DueDateFilter.Enabled Then
                    .Append(" and duedate between ").Append(CInt(_DueDateFilter.FromValue)).Append(" and ").Append(CInt(_DueDateFilter.ToValue))
                End If

                If _Supplier <> 0 Then
                    .Append(" and sidecode=").Append(_Supplier)
                End If

                If Not _ShowPaidInvoices Then
                    ' Keeps documents whose remaining balance (net minus payments, discounts and
                    ' returns) exceeds 0.05. Example: net 100.00 with 99.97 paid leaves 0.03, so
                    ' the document counts as paid and is dropped.
                    .Append(" and (select documents.amount+documents.salestaxes+documents.additions-documents.discount-isnull(sum(s.payments+s.discount+s.returned),0)" &
                            " from suppmoves s where s.document=documents.serial) > 0.05") 'considered paid even if after invoicing some odd pennies adjustments appear
                End If

                ' An empty list adds no doctype restriction, so documents of every type are
                ' returned.
                If _Doctypes.Count > 0 Then
                    .Append(" and doctype in (").Append(GetListOfIntegersForSQL(_Doctypes)).Append(")")
                End If

                If _ShowOverDueOnly Then
                    ' Compares against the database server's current date passed through
                    ' dbo.gdatex; the strict less-than means a document due today is not yet
                    ' overdue.
                    .Append(" and duedate<dbo.gdatex(GETDATE())")
                End If


                If _CoinFilter.Enabled Then
                    .Append(" and coin=").Append(_CoinFilter.Value.ToString)
                End If

                If _SpecificDocSerial <> 0 Then
                    .Append(" and documents.serial=").Append(_SpecificDocSerial)
                End If

                .Append(" order by duedate")
                If _TopN > 0 Then
                    .Append(" desc")
                End If
            End With


            Dim _Datatable As New DataTable("d")

            ' This adapter is given a connection string rather than a connection, so Fill opens
            ' and closes its own connection.
            Using _dataAdapter As New SqlClient.SqlDataAdapter(_Query.ToString, GetConStr())
                _dataAdapter.Fill(_Datatable)
            End Using

            Return _Datatable
        Catch ex As Exception
            LogError(ex.ToString & " :: @reportsdb.GetDetailedPurchasesDocumentsDueDateSituationReport")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns the data of the detailed purchases documents payment status (discounts e.t.c) report
    ''' </summary>
    ''' <param name="_ObligatoryDocTypes">Affected Doctypes</param>
    ''' <param name="_DocDate">Documents Date Criteria</param>
    ''' <param name="_DueDate">Documents Due Date Criteria</param>
    ''' <param name="_SideCode">Filter for a specific suppleir</param> 
    Public Shared Function GetPurchaseDocumentsPaymentStatusReport(_ObligatoryDocTypes As List(Of Integer), _DocDate As ObjRangeFilter, _DueDate As ObjRangeFilter, _SideCode As OptionalInteger, _ShowDueDateColumn As Boolean, _ShowDoctypeColumn As Boolean, _ShowStoreColumn As Boolean, _ShowSideCodeColumn As Boolean, _ShowDocSerialColumn As Boolean, Optional _HidePaidInvoices As Boolean = False) As DataTable
        ' Reads DocumentsView and computes discount, tax discount, payment and return per document
        ' through database functions called once for each returned row. Results are ordered by
        ' date then code.
        Using _Connection As New SqlClient.SqlConnection(GetConStr())
            Try
                Dim _sql As New Text.StringBuilder("select d.movedate,d.code,d.net AS inv" &
                                                    ",dbo.GetInvoiceDiscount(d.serial) AS dis" &
                                                    ",dbo.GetInvoiceTaxesDiscount(d.serial) AS taxdis" &
                                                    ",dbo.getinvoicepayment(d.serial) AS paid" &
                                                    ",dbo.GetInvoiceReturn(d.serial) AS returned")

                With _sql

                    If _ShowDocSerialColumn Then
                        .Append(",d.serial as docserial")
                    End If

                    If _ShowDoctypeColumn Then
                        .Append(",d.doctype")
                    End If

                    If _ShowStoreColumn Then
                        .Append(",d.store")
                    End If

                    If _ShowSideCodeColumn Then
                        .Append(",d.sidecode")
                    End If

                    If _ShowDueDateColumn Then
                        .Append(",d.duedate")
                    End If

                    .Append(" FROM dbo.DocumentsView d")
                    ' The doctype list is always applied here, unlike the previous report where an
                    ' empty list means no restriction.
                    .Append(" where d.doctype in (").Append(GetSqlStringFromListOfObjects(_ObligatoryDocTypes)).Append(")")

                    If _DocDate.Enabled Then
                        .Append(" and d.movedate between ").Append(CInt(_DocDate.FromValue)).Append(" and ").Append(CInt(_DocDate.ToValue))
                    End If

                    If _DueDate.Enabled Then
                        .Append(" and d.duedate between ").Append(CInt(_DueDate.FromValue)).Append(" and ").Append(CInt(_DueDate.ToValue))
                    End If


                    If _SideCode.Enabled Then
                        .Append(" and d.sidecode=").Append(_SideCode.Value)
                    End If

                    If _HidePaidInvoices Then
                        ' Hides documents whose remaining balance lies within ±0.05. Example: a
                        ' remainder of 0.04 is hidden, while -0.10 (overpaid) or 0.10 stays
                        ' visible.
                        .Append(" and (d.net-dbo.GetInvoiceDiscount(d.serial)-dbo.GetInvoiceTaxesDiscount(d.serial)-dbo.getinvoicepayment(d.serial)-dbo.GetInvoiceReturn(d.serial))" &
                                " not between -0.05 and 0.05")
                    End If

                    .Append(" order by d.movedate,d.code")

                End With

                Dim _Datatable As New DataTable("d")

                Using _DataAdapter As New SqlClient.SqlDataAdapter(_sql.ToString, _Connection)
                    _DataAdapter.Fill(_Datatable)
                End Using

                Return _Datatable

            Catch ex As Exception
                LogError(ex.ToString & " :: @@MC_Shared.ReportsDB.GetPurchaseDocumentsPaymentStatus")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the data of the Suppliers Detailed Discounts report
    ''' </summary>
    ''' <param name="_Interval">Documents Date Criteria</param>
    ''' <param name="_Supplier">Filter for a specific suppleir</param> 
    Public Shared Function GetSuppliersDetailedDiscountReport(_Interval As ObjRangeFilter, _Supplier As Integer) As DataTable

        Using _connection As New SqlClient.SqlConnection(GetConStr)
            Try
                ' Selects supplier moves in the date range where every listed field (movecode,
                ' safemove, guard, bankmove, recno, payments, returned) is zero, reporting the
                ' discount as amount. The doctype and doccode subqueries give NULL when the move
                ' has no matching document.
                Using _command As New SqlClient.SqlCommand("select movedate,discount as amount,movetext,suppliers.serial as SupplierCode" &
                                                           ",(select documents.doctype from documents where documents.serial=suppmoves.document) as doctype" &
                                                           ",(select documents.code from documents where documents.serial=suppmoves.document) as doccode" &
                                                           " from suppmoves inner join suppliers on suppliers.serial=suppmoves.supplier where suppmoves.movedate between @startx and @endx" &
                                                           " and movecode=0 and safemove=0 and guard=0 and bankmove=0 and recno=0 and payments=0 and returned=0" &
                                                           IIf(_Supplier = 0, "", " and suppliers.serial=" & _Supplier) & " order by movedate", _connection)

                    With _command.Parameters
                        ' Both interval bounds are read regardless of the filter's Enabled flag,
                        ' so this report always applies the date range.
                        .AddWithValue("@startx", CInt(_Interval.FromValue))
                        .AddWithValue("@endx", CInt(_Interval.ToValue))
                    End With

                    Using _dataAdapter As New SqlClient.SqlDataAdapter(_command)
                        Dim _Datatable As New DataTable("d")
                        _dataAdapter.Fill(_Datatable)

                        Return _Datatable
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ReportsDB.GetSuppliersDetailedDiscountReport")
                Return Nothing
            End Try
        End Using
    End Function


#End Region


End Class
