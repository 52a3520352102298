' Builds report DataTables from the sales database. Each function composes SQL text from its flags
' and filters, then fills a table named "d" through a SqlDataAdapter. Each function opens its own
' connection in a Using block, so nothing is shared between calls except the
' StartupRoutines.UserBranchCode value that the two document reports read. Dates are passed as
' integers and compared directly with the movedate and duedate columns. Each catch block either
' logs through LogError or passes the text to SharedFunctions.ThrowError, and then returns
' Nothing, so callers must handle a Nothing result.
Imports System.Data.SqlClient
Imports System.Text
Imports MC_Shared.StartupRoutines
Imports MC_Shared.DataStructures
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.GeneralProcedures
Imports SoftexEngine.Date_
Imports SoftexEngine.SortAndSearchUtility
Imports SoftexEngine.OptionalParameters

Partial Public Class ReportsDB

    ''' <summary>
    ''' Returns one row per day from _FromDate to _ToDate holding the running balance, which is
    ''' invoices minus payments, discount and returned, for clients whose status is 1. When _Client
    ''' is nonzero, only that client is counted. The first query gives the opening total and the
    ''' second gives per-day sums, which the loop adds up. Example: opening 1000, day F+1 sums to
    ''' 200 and day F+2 has no moves, giving (F,1000), (F+1,1200), (F+2,1200).
    ''' </summary>
    Public Shared Function GetClientsBalancesDailyStats_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, Optional ByVal _Client As Integer = 0, Optional ByVal _ConnStr As String = "") As DataTable
        ' A blank _ConnStr falls back to the shared connection string. IIf evaluates both
        ' branches, so GetConStr is called even when a string is supplied.
        Using _Con As New System.Data.SqlClient.SqlConnection(IIf(_ConnStr.Trim.Length = 0, SharedFunctions.GetConStr(), _ConnStr))
            Try
                ' The two columns are filled by position in Rows.Add, as (day, running total).
                Dim _Res As New DataTable("d")
                With _Res.Columns
                    .Add("movedate", GetType(Int32))
                    .Add("amount", GetType(Decimal))
                End With
                ' An aggregate without GROUP BY always yields exactly one row, and isnull turns an
                ' empty sum into 0. Row 0 therefore exists and holds a number even when there are
                ' no moves on or before _FromDate.
                Using _Da As New SqlDataAdapter("select isnull(sum(cm.invoices-cm.payments-cm.discount-cm.returned),0) from cmoves cm inner join clients on cm.client=clients.serial where clients.status=" & 1 & " and cm.movedate<=@startx" & IIf(_Client = 0, "", " and cm.client=" & _Client), _Con)
                    With _Da.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        ' @endx is only used by the command text set further down, which reuses
                        ' this same SelectCommand and its parameter collection.
                        .AddWithValue("@endx", _ToDate)
                    End With

                    Dim _Total As Decimal = 0
                    Using _Dt As New DataTable("t")
                        _Da.Fill(_Dt)
                        _Total = CDec(_Dt.Rows(0)(0))
                        ' The first output row is dated _FromDate itself and carries everything up
                        ' to and including that day.
                        _Res.Rows.Add(_FromDate, _Total)
                    End Using

                    Using _Dt As New DataTable("d")
                        ' Reuses the adapter and both parameters. Starting at @startx + 1 keeps
                        ' _FromDate from being counted twice, because the opening row already
                        ' includes it. GROUP BY gives at most one row per movedate.
                        _Da.SelectCommand.CommandText = "select movedate,isnull(sum(cm.invoices-cm.payments-cm.discount-cm.returned),0) as b from cmoves cm inner join clients on cm.client=clients.serial where clients.status=" & 1 & " and cm.movedate between (@startx + 1) and @endx" & IIf(_Client = 0, "", " and cm.client=" & _Client) & " group by cm.movedate"
                        _Da.Fill(_Dt)
                        Dim _Filter As String
                        ' Steps the integer date by 1 and emits a row for every value, including
                        ' days with no moves, which carry the previous total forward. If _ToDate
                        ' is below _FromDate, only the opening row is returned.
                        For _F As Integer = _FromDate + 1 To _ToDate
                            _Filter = "movedate=" & _F
                            ' The Select check skips Compute for days with no row, since Compute
                            ' returns DBNull when nothing matches the filter and adding that to a
                            ' Decimal would fail.
                            If _Dt.Select(_Filter).Length > 0 Then _Total += _Dt.Compute("sum(b)", _Filter)
                            _Res.Rows.Add(_F, _Total)
                        Next
                        ' Marks the added rows as unchanged, so a caller reading RowState sees no
                        ' pending inserts.
                        _Res.AcceptChanges()
                    End Using
                    Return _Res
                End Using

            Catch ex As Exception
                ' Any failure, including a fill or conversion error, is logged and Nothing is
                ' returned instead of a table.
                LogError(ex.ToString & " :: @MC_Shared.Reportsdb.GetClientsBalancesDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Groups documents with a nonzero visatype in the inclusive date range. It sums visapayment as
    ''' amount and visapayment times Visacommission percent as comvalue; for example, a 500 payment
    ''' at commission 2 gives 10. An empty _DocTypes list applies no doctype restriction.
    ''' </summary>
    Public Shared Function GetTotalDocumentsNetValuesAndVisaCommissionsOverVisaTypes_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _DocTypes As List(Of Integer)) As DataTable
        Using _Con As New System.Data.SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Dim _Res As New DataTable("d")
                ' The doctype list is rendered into the SQL text by GetSqlStringFromListOfObjects,
                ' while the two dates travel as parameters.
                Using _Com As New System.Data.SqlClient.SqlCommand("select visatype,sum(visapayment) as amount,sum(visapayment*0.01*Visacommission) as comvalue from documents where visatype<>0" & IIf(_DocTypes.Count > 0, " and doctype in (" & GetSqlStringFromListOfObjects(_DocTypes) & ")", "") & " and movedate between @startx and @endx group by visatype", _Con)
                    With _Com.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Using _Da As New System.Data.SqlClient.SqlDataAdapter(_Com)
                        _Da.Fill(_Res)
                    End Using
                End Using
                Return _Res
            Catch ex As Exception
                LogError(ex.ToString & " :: @@MC_Shared.Reportsdb.GetTotalDocumentsNetValuesOverVisaTypes_DataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists cmoves rows in the inclusive date range. movedate and movetext always come first, and
    ''' the other columns are appended in the order of the Show flags. Each Filter flag adds a
    ''' "column&lt;&gt;0" condition joined with AND, so when several are set a row must be nonzero
    ''' in every chosen amount.
    ''' </summary>
    Public Shared Function GetCmovesDataTable(ByVal _FromDate As Integer, _
                                              ByVal _ToDate As Integer, _
                                              ByVal _Client As OptionalInteger, _
                                              ByVal _ShowInvoices As Boolean, _
                                              ByVal _ShowPayments As Boolean, _
                                              ByVal _ShowDiscount As Boolean, _
                                              ByVal _ShowReturned As Boolean, _
                                              ByVal _ShowClientCodeColumn As Boolean, _
                                              ByVal _ShowCMoveSerialColumn As Boolean, _
                                              ByVal _ShowCoinColumns As Boolean, _
                                              ByVal _FilterForPayments As Boolean, _
                                              ByVal _FilterForDiscount As Boolean, _
                                              ByVal _FilterForInvoices As Boolean, _
                                              ByVal _FilterForReturns As Boolean) As DataTable

        Using _Con As New SqlConnection(SharedFunctions.GetConStr)
            Try

                Dim _StringBuilder As New System.Text.StringBuilder("select movedate,movetext")
                With _StringBuilder
                    If _ShowInvoices Then _StringBuilder.Append(",invoices")
                    If _ShowPayments Then _StringBuilder.Append(",payments")
                    If _ShowDiscount Then _StringBuilder.Append(",discount")
                    If _ShowReturned Then _StringBuilder.Append(",returned")
                    If _ShowClientCodeColumn Then _StringBuilder.Append(",client")
                    If _ShowCMoveSerialColumn Then _StringBuilder.Append(",serial")
                    If _ShowCoinColumns Then _StringBuilder.Append(",coin,coinrate")
                    ' The dates are written into the text as integer literals rather than
                    ' parameters.
                    .Append(" from cmoves").Append(" where movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate)
                    ' The client restriction applies only when the OptionalInteger is Enabled;
                    ' otherwise its Value is ignored.
                    If _Client.Enabled Then _StringBuilder.Append(" and client=").Append(_Client.Value)
                    If _FilterForDiscount Then _StringBuilder.Append(" and discount<>0")
                    If _FilterForInvoices Then _StringBuilder.Append(" and invoices<>0")
                    If _FilterForPayments Then _StringBuilder.Append(" and payments<>0")
                    If _FilterForReturns Then _StringBuilder.Append(" and returned<>0")
                    ' Sorting by serial inside each day keeps moves in a stable order, and SQL
                    ' Server allows ordering by serial even when that column was not selected.
                    .Append(" order by movedate,serial")
                End With
                Using _Da As New SqlDataAdapter(_StringBuilder.ToString, _Con)
                    Dim _Res As New DataTable("d")
                    _Da.Fill(_Res)
                    Return _Res
                End Using
            Catch ex As Exception
                ' The exception text goes to ThrowError; the Return Nothing after it only runs if
                ' ThrowError returns normally.
                SharedFunctions.ThrowError(ex.ToString & " :: @ ReportsDB.GetCmovesDataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Lists documents from DocumentsView with their net value and the discount, tax discount, paid
    ''' and returned amounts, each taken from a database function per document serial. When
    ''' HidePaidInvoices_ is set, the remaining balance net − dis − taxdis − paid − returned is
    ''' computed in the WHERE clause. Documents whose balance lies within ±0.05 are dropped; for
    ''' example, net 100, dis 5 and paid 94.97 leave 0.03, so that document is hidden.
    ''' </summary>
    Public Shared Function GetSalesDocumentsPaymentStatusReport(ByVal ObligatoryDocTypes_ As List(Of Integer), _
                                                                ByVal DocDate_ As DataStructures.ObjRangeFilter, _
                                                                ByVal DueDate_ As DataStructures.ObjRangeFilter, _
                                                                ByVal SideCode_ As OptionalInteger, _
                                                                ByVal ShowDueDateColumn_ As Boolean, _
                                                                ByVal ShowDoctypeColumn_ As Boolean, _
                                                                ByVal ShowStoreColumn_ As Boolean, _
                                                                ByVal ShowSideCodeColumn_ As Boolean, _
                                                                ByVal ShowDocSerialColumn_ As Boolean, _
                                                                ByVal ShowSalesManColumn_ As Boolean, _
                                                                ByVal SalesMan_ As OptionalInteger, _
                                                                Optional ByVal HidePaidInvoices_ As Boolean = False, _
                                                                Optional ByVal ShowAllSalesMenSubAccounts_ As Boolean = False, Optional ByVal Coin_ As Integer = 0) As System.Data.DataTable

        Using _Con As New System.Data.SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try

                Dim _StringBuilder As New StringBuilder("select d.movedate,d.code,d.net AS inv,dbo.GetInvoiceDiscount(d.serial) AS dis")

                With _StringBuilder
                    ' These seven base columns (movedate, code, inv, dis, taxdis, paid, returned)
                    ' are always present; the flags below only append further columns after them.
                    _StringBuilder.Append(",dbo.GetInvoiceTaxesDiscount(d.serial) AS taxdis,dbo.getinvoicepayment(d.serial) AS paid,dbo.GetInvoiceReturn(d.serial) AS returned")
                    If ShowDocSerialColumn_ Then _StringBuilder.Append(",d.serial as docserial")
                    If ShowDoctypeColumn_ Then _StringBuilder.Append(",d.doctype")
                    If ShowSalesManColumn_ Then _StringBuilder.Append(",d.salesman")
                    If ShowStoreColumn_ Then _StringBuilder.Append(",d.store")
                    If ShowSideCodeColumn_ Then _StringBuilder.Append(",d.sidecode")
                    If ShowDueDateColumn_ Then _StringBuilder.Append(",d.duedate")
                    ' A nonzero Coin_ only adds the coin and coinrate columns; it does not
                    ' restrict rows to that coin.
                    If Coin_ <> 0 Then _StringBuilder.Append(",d.coin,d.coinrate")

                    .Append(" FROM dbo.DocumentsView d")
                    ' The doctype list is always applied here, with no empty-list branch as in the
                    ' visa report.
                    .Append(" where d.doctype in (").Append(GetSqlStringFromListOfObjects(ObligatoryDocTypes_)).Append(")")
                    ' When StartupRoutines.UserBranchCode is nonzero, only sides whose client
                    ' branch is -1 or that code are kept. Clients in branch -1 therefore appear
                    ' for every branch.
                    If StartupRoutines.UserBranchCode <> 0 Then _StringBuilder.Append(" and d.sidecode in ( select serial from clients where branch in (-1," & StartupRoutines.UserBranchCode & "))")
                    ' FromValue and ToValue are converted with Convert.ToInt32; a value that
                    ' cannot be converted throws and ends up in the catch block.
                    If DocDate_.Enabled Then .Append(" and d.movedate between ").Append(Convert.ToInt32(DocDate_.FromValue)).Append(" and ").Append(Convert.ToInt32(DocDate_.ToValue))
                    If DueDate_.Enabled Then .Append(" and d.duedate between ").Append(Convert.ToInt32(DueDate_.FromValue)).Append(" and ").Append(Convert.ToInt32(DueDate_.ToValue))
                    If SideCode_.Enabled Then .Append(" and d.sidecode=").Append(SideCode_.Value)

                    If SalesMan_.Enabled Then
                        If ShowAllSalesMenSubAccounts_ Then
                            ' Matches the chosen salesman and every salesman whose treecode starts
                            ' with that salesman's treecode, which is a prefix match over the
                            ' tree. For example, treecode '01' selects '01', '0103' and '010305'.
                            .Append(" and d.salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=").Append(SalesMan_.Value).Append(") + '%')")
                        Else
                            .Append(" and d.salesman=").Append(SalesMan_.Value)
                        End If
                    End If

                    ' The database functions are called again here because SQL Server cannot refer
                    ' to the select-list aliases inside WHERE.
                    If HidePaidInvoices_ Then .Append(" and (d.net-dbo.GetInvoiceDiscount(d.serial)-dbo.GetInvoiceTaxesDiscount(d.serial)-dbo.getinvoicepayment(d.serial)-dbo.GetInvoiceReturn(d.serial)) not between -0.05 and 0.05")
                    ' Orders by date, then by document code within the same day.
                    .Append(" order by d.movedate,d.code")
                End With

                Dim _Res As New System.Data.DataTable("d")

                Using _Adp As New SqlClient.SqlDataAdapter(_StringBuilder.ToString, _Con)
                    _Adp.Fill(_Res)
                End Using

                Return _Res

            Catch ex As Exception
                SharedFunctions.ThrowError(ex.ToString & " :: @@MC_Shared.ReportsDB.GetSalesDocumentsPaymentStatus")
                Return Nothing
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Lists rows from the Documents table with fixed value columns, and optional columns appended
    ''' by the Show flags. All filters are joined with AND, so each enabled one narrows the result
    ''' further. The client city, area, type and branch filters all work through the sidecode of the
    ''' document, matched against clients.serial.
    ''' </summary>
    Public Shared Function GetSalesDocumentsListingReport(ByVal _ObligatoryDocTypes As List(Of Integer), _
                                                          ByVal _DocDate As DataStructures.ObjRangeFilter, _
                                                          ByVal _DueDate As DataStructures.ObjRangeFilter, _
                                                          ByVal _SideCode As OptionalInteger, _
                                                          ByVal _ShowDueDateColumn As Boolean, _
                                                          ByVal _ShowDoctypeColumn As Boolean, _
                                                          ByVal _ShowStoreColumn As Boolean, _
                                                          ByVal _ShowSideCodeColumn As Boolean, _
                                                          ByVal _ShowDocSerialColumn As Boolean, _
                                                          ByVal _ShowSalesManColumn As Boolean, _
                                                          ByVal _SalesMan As OptionalInteger, _
                                                          ByVal _ClientCity As OptionalInteger, _
                                                          ByVal _ClientArea As OptionalInteger, _
                                                          ByVal _ClientCtype As OptionalInteger, _
                                                          ByVal _ClientBranch As OptionalInteger) As System.Data.DataTable

        Using _Con As New System.Data.SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try

                Dim _StringBuilder As New StringBuilder("select movedate,code,doctype,amount,salestaxes,discount,additions,sidecode")

                With _StringBuilder
                    If _ShowDocSerialColumn Then _StringBuilder.Append(",serial as docserial")
                    If _ShowDoctypeColumn Then _StringBuilder.Append(",doctype")
                    If _ShowSalesManColumn Then _StringBuilder.Append(",salesman")
                    If _ShowStoreColumn Then _StringBuilder.Append(",store")
                    If _ShowSideCodeColumn Then _StringBuilder.Append(",sidecode")
                    If _ShowDueDateColumn Then _StringBuilder.Append(",duedate")

                    .Append(" FROM Documents ")

                    ' The doctype list is always applied; it is rendered into the text by
                    ' GetSqlStringFromListOfObjects.
                    .Append(" where doctype in (").Append(GetSqlStringFromListOfObjects(_ObligatoryDocTypes)).Append(")")
                    ' The same branch visibility rule as the payment status report: clients in
                    ' branch -1 or in StartupRoutines.UserBranchCode.
                    If StartupRoutines.UserBranchCode <> 0 Then _StringBuilder.Append(" and sidecode in (select serial from clients where branch in (-1," & StartupRoutines.UserBranchCode & "))")
                    If _DocDate.Enabled Then .Append(" and movedate between ").Append(Convert.ToInt32(_DocDate.FromValue)).Append(" and ").Append(Convert.ToInt32(_DocDate.ToValue))
                    If _DueDate.Enabled Then .Append(" and duedate between ").Append(Convert.ToInt32(_DueDate.FromValue)).Append(" and ").Append(Convert.ToInt32(_DueDate.ToValue))
                    If _SideCode.Enabled Then .Append(" and sidecode=").Append(_SideCode.Value)
                    ' Unlike the payment status report, the salesman filter here is always an
                    ' exact match, with no subtree option.
                    If _SalesMan.Enabled Then .Append(" and salesman=").Append(_SalesMan.Value)
                    If _ClientCity.Enabled Then
                        .Append(" and sidecode in (select serial from clients where city=").Append(_ClientCity.Value).Append(")")
                    End If
                    If _ClientArea.Enabled Then
                        ' Selects clients whose area is the chosen area or any area below it,
                        ' using the same treecode prefix match as the salesman tree.
                        .Append(" and sidecode in (select serial from clients where area in (Select serial from areas where treecode like (select treecode from areas where serial=").Append(_ClientArea.Value).Append(") + '%'))")
                    End If
                    If _ClientCtype.Enabled Then
                        ' A side matches if its own ctype is in the chosen subtree, or if
                        ' View_ClientsRelatedCtypes links the client to a ctype in that subtree.
                        ' The outer parentheses keep this OR from leaking into the AND chain
                        ' around it.
                        .Append(" and (")
                        .Append("(sidecode in (select serial from clients where [ctype] in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=").Append(_ClientCtype.Value).Append(") + '%')))")
                        .Append(" or ")
                        .Append("(")
                        .Append("sidecode in (")
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=").Append(_ClientCtype.Value).Append(") + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                    End If
                    If _ClientBranch.Enabled Then
                        ' This exact branch filter is separate from the UserBranchCode
                        ' restriction; when both apply, a client must satisfy both.
                        .Append(" and sidecode in (select serial from clients where branch=").Append(_ClientBranch.Value).Append(")")
                    End If
                    .Append(" order by movedate,code")

                    ' The query runs and returns from inside the With block, after the whole WHERE
                    ' clause and the ORDER BY have been appended.
                    Dim _Res As New System.Data.DataTable("d")
                    Using _Adp As New SqlClient.SqlDataAdapter(_StringBuilder.ToString, _Con)
                        _Adp.Fill(_Res)
                    End Using

                    Return _Res

                End With

            Catch ex As Exception
                LogError(ex.ToString & " :: @@MC_Shared.ReportsDB.GetSalesDocumentsListingReport")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists discount moves from cmoves joined to clients. A row counts only when movecode,
    ''' safemove, guard, bankmove, recno, payments and returned are all 0. doctype and doccode come
    ''' from correlated subqueries on cmoves.document and are NULL when no document matches. A 0 in
    ''' _ClientCode, _City, _Area or _Ctype means no filter on that field, and area and ctype are
    ''' matched exactly rather than by tree.
    ''' </summary>
    Public Shared Function GetClientsDetailedDiscountReport(ByVal _Interval As DataStructures.ObjRangeFilter, ByVal _ClientCode As Integer, _
                                                            ByVal _City As Integer, ByVal _Area As Integer, _
                                                            ByVal _Ctype As Integer) As DataTable
        Using _Con As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Using _Com As New SqlClient.SqlCommand("select movedate,discount as amount,movetext,clients.serial as clientcode," & _
                                                       "(select documents.doctype from documents where documents.serial=cmoves.document) as doctype," & _
                                                       "(select documents.code from documents where documents.serial=cmoves.document) as doccode " & _
                                                       "from cmoves inner join clients on clients.serial=cmoves.client" & _
                                                       " where cmoves.movedate between @startx and @endx" & _
                                                       " and movecode=0 and safemove=0 and guard=0 and bankmove=0 and recno=0" & _
                                                       " and payments=0 and returned=0" & _
                                                       IIf(_ClientCode = 0, "", " and clients.serial=" & _ClientCode) & _
                                                       IIf(_City = 0, "", " and clients.city=" & _City) & _
                                                       IIf(_Area = 0, "", " and clients.area=" & _Area) & _
                                                       IIf(_Ctype = 0, "", " and clients.ctype=" & _Ctype) & _
                                                       " order by movedate", _Con)
                    With _Com.Parameters
                        ' The interval is always applied; its Enabled flag is not read here, so
                        ' both bounds must be convertible to Int32.
                        .AddWithValue("@startx", Convert.ToInt32(_Interval.FromValue))
                        .AddWithValue("@endx", Convert.ToInt32(_Interval.ToValue))
                    End With
                    Using _Da As New SqlDataAdapter(_Com)
                        Dim _Res As New System.Data.DataTable("d")
                        _Da.Fill(_Res)
                        Return _Res
                    End Using
                End Using
            Catch ex As Exception
                SharedFunctions.ThrowError(ex.ToString & " :: @ReportsDB.GetClientsDetailedDiscountReport")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Per document in the date range, computes sales value as qtyout times price and sales cost as
    ''' qtyout times the current items.buyprice, not the price at the time of sale. Return value and
    ''' cost come from the item moves of documents that cmoves links back through SourceDoc. Derived
    ''' columns then give net sales, net cost, profit and a percentage.
    ''' </summary>
    Public Shared Function GetSalesDocumentsProfitAnalysisBasedOnCurrentItemsBuyPrice(ByVal _FromDate As Integer, ByVal _ToDate As Integer, _
                                                                                      ByVal _Doctypes As List(Of Integer), _
                                                                                      ByVal _Store As Integer, _
                                                                                      ByVal _SideCode As Integer, _
                                                                                      ByVal _ShowSalesReturnNotLinkedToInvoices As Boolean, _
                                                                                      ByVal _ShowDocTypeColumn As Boolean) As DataTable
        Using _Con As New SqlConnection(SharedFunctions.GetConStr)
            Try

                Dim _S As New StringBuilder("select code,movedate,sidecode,store")
                With _S
                    If _ShowDocTypeColumn Then .Append(",doctype")
                    ' Each isnull turns a document with no matching item moves into 0 instead of
                    ' NULL, so the expression columns added later never see DBNull.
                    .Append(",isnull((select sum(itemmoves.qtyout * itemmoves.price) from itemmoves where itemmoves.document=documents.serial),0) as salesvalue")
                    .Append(",isnull((select SUM(itemmoves.qtyout * items.buyprice) from itemmoves inner join items on items.serial=itemmoves.itemcode where document=documents.serial),0) as SalesCost")
                    ' The return documents are those whose cmoves rows have SourceDoc equal to
                    ' this document's serial; their qtyin is valued at the price stored on each
                    ' item move.
                    .Append(",isnull((select sum(itemmoves.qtyin * itemmoves.price) from itemmoves where itemmoves.document in (select document from cmoves where SourceDoc=documents.serial)),0) as ReturnValue")
                    .Append(",isnull((select sum(itemmoves.qtyin * items.buyprice) from itemmoves inner join items on items.serial=itemmoves.itemcode where itemmoves.document in (select document from cmoves where SourceDoc=documents.serial)),0) as ReturnCost")
                    .Append(" from documents")
                    .Append(" where movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate)
                    If _Store <> 0 Then .Append(" and store=").Append(_Store)
                    If _SideCode <> 0 Then .Append(" and sidecode=").Append(_SideCode)
                    ' An empty _Doctypes applies no doctype filter. Otherwise the values are
                    ' joined with commas, so {1, 3} produces " and doctype in (1,3)".
                    If _Doctypes.Count > 0 Then
                        .Append(" and doctype in (")
                        Dim _F As Boolean = True
                        For Each _T As Integer In _Doctypes
                            If _F Then
                                _F = False
                            Else
                                .Append(",")
                            End If
                            .Append(_T)
                        Next
                        .Append(")")
                    End If

                    Dim _Res As New System.Data.DataTable("d")

                    ' Inside With _S, .ToString is the builder's text, so this adapter runs the
                    ' first query.
                    Using _Adp As New SqlClient.SqlDataAdapter(.ToString, _Con)

                        _Adp.Fill(_Res)

                        ' The optional second query appends more rows into the same _Res. Fill
                        ' matches columns by name, so its different column order does not matter.
                        ' It sets salesvalue and salescost to 0, and only the date, store and side
                        ' filters apply to it, not _Doctypes.
                        If _ShowSalesReturnNotLinkedToInvoices Then

                            Dim _S2 As New StringBuilder("select code,movedate,sidecode,store,0 as salesvalue,0 as salescost")
                            With _S2
                                If _ShowDocTypeColumn Then .Append(",doctype")
                                ' Return value and cost for these rows come from the document's
                                ' own item moves, and only from cmoves rows where sourcedoc is 0.
                                .Append(",isnull((select sum(itemmoves.qtyin * itemmoves.price) from itemmoves where itemmoves.document in (select document from cmoves where document=documents.serial and sourcedoc=0)),0) as ReturnValue")
                                .Append(",isnull((select sum(itemmoves.qtyin * items.buyprice) from itemmoves inner join items on items.serial=itemmoves.itemcode where itemmoves.document in (select document from cmoves where document=documents.serial and sourcedoc=0)),0) as ReturnCost")
                                .Append(" from documents")
                                ' Restricts this second query to doctype 5.
                                .Append(" where movedate between ").Append(_FromDate).Append(" and ").Append(_ToDate).Append(" and doctype=").Append(5)
                                ' Excludes documents that appear as the sourcedoc of any cmove, so
                                ' a document is not counted again here when it was already
                                ' attached to a sale.
                                .Append(" and serial not in (Select sourcedoc from cmoves where sourcedoc<>0)")
                                If _Store <> 0 Then .Append(" and store=").Append(_Store)
                                If _SideCode <> 0 Then .Append(" and sidecode=").Append(_SideCode)
                            End With
                            ' Reuses the same adapter and open connection by replacing only the
                            ' command text.
                            _Adp.SelectCommand.CommandText = _S2.ToString
                            _Adp.Fill(_Res)

                        End If

                    End Using

                    ' These are DataTable expression columns, recalculated from each row's values.
                    ' netprofit refers to netsales and netsalescost, so those two must be added
                    ' first. Example: salesvalue 1000, returnvalue 100, salescost 700, returncost
                    ' 70 give netsales 900, netsalescost 630 and netprofit 270.
                    With _Res.Columns
                        .Add("netsales", GetType(Decimal), "salesvalue-returnvalue")
                        .Add("netsalescost", GetType(Decimal), "salescost-returncost")
                        .Add("netprofit", GetType(Decimal), "netsales-netsalescost")
                        ' profitPrecentage is an ordinary column, not an expression; it is filled
                        ' row by row in the loop below, with 0 as its default.
                        .Add("profitPrecentage", GetType(Decimal)).DefaultValue = 0
                    End With

                    ' The percentage is netprofit over netsales times 100, so 270 on 900 gives 30.
                    ' Rows with zero netsales or zero salesvalue are set to 0. This covers
                    ' every row from the second query and avoids division by zero.
                    For Each _R As DataRow In _Res.Rows
                        If _R("netsales") <> 0 AndAlso _R("salesvalue") <> 0 Then
                            _R("profitPrecentage") = _R("netprofit") / _R("netsales") * 100
                        Else
                            _R("profitPrecentage") = 0
                        End If
                    Next
                    ' Accepts the percentage edits, so the returned rows carry no pending
                    ' modifications.
                    _Res.AcceptChanges()

                    Return _Res
                End With

            Catch ex As Exception
                ' Errors are logged and Nothing is returned, including errors from either fill or
                ' from the percentage loop.
                LogError(ex.ToString & " :: @ReportsDB.GetSalesDocumentsProfitAnalysisBasedOnCurrentItemsBuyPrice")
                Return Nothing
            End Try
        End Using
    End Function

End Class
