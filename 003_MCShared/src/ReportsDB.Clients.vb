' Builds client and sales report tables by running SQL queries and returning the results as
' DataTables. Every function opens its own connection, usually from GetConStr, and builds the
' query text from fixed fragments plus optional filter clauses, adding a matching parameter for
' each clause. Several functions read the shared UserBranchCode so that only clients in branch -1
' or the user's branch are returned. The functions do not depend on one another and need no call
' order. On failure they differ: some rename the table to "err", some return Nothing, and one
' returns the table as it stands.
Imports System.Text
Imports MC_Shared.DataStructures
Imports MC_SharedTranslation
Imports MC_Shared.DocumentTypes
Imports MC_Shared.SystemEnums
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Data_Handling_Modules

Public Class ReportsDB

    ''' <summary>
    ''' Returns one row per sales document with its net, its unpaid amount and its dates. Zero in
    ''' _ClientCode or _SalesMan means no filter on that field. On failure the table comes back with
    ''' TableName "err" instead of throwing, so callers have to check the name.
    ''' </summary>
    Public Shared Function GetSalesDocumentsAgingReport(ByVal _ClientCode As Integer, ByVal _ShowSalesInvoices As Boolean, ByVal _ShowInnerSales As Boolean, ByVal _PaymentStatus As SystemEnums.EnumPaymentStatus, ByVal _DateFilter As ObjDateFilter, ByVal _SalesMan As Integer, ByVal _ShowAllSalesMenSubAccounts As Boolean) As DataTable
        Dim GetSalesDocumentsAgingReportRet As DataTable = New DataTable("d")
        Dim GetClient As SqlClient.SqlDataAdapter
        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try
                ' The IN list starts with -1 so it is never empty. With both flags on it becomes
                ' "-1,8,4"; with neither it is "-1" and matches only rows whose doctype is -1.
                Dim b As String = "-1"
                If _ShowInnerSales Then
                    b &= "," & 8
                End If
                If _ShowSalesInvoices Then
                    b &= "," & 4
                End If

                Dim PaymentStatusFilter As String = ""
                ' All adds no clause. Paid needs an unpaid amount of exactly 0 and UnPaid needs
                ' more than 0, so a document with a negative unpaid amount appears only under All.
                Select Case _PaymentStatus
                    Case EnumPaymentStatus.All
                    Case EnumPaymentStatus.Paid
                        PaymentStatusFilter = " and dbo.getinvoiceunpaid(serial)=0"
                    Case EnumPaymentStatus.UnPaid
                        PaymentStatusFilter = " and dbo.getinvoiceunpaid(serial)>0"
                End Select

                ' Each optional clause here has a matching AddWithValue below under the same
                ' condition. If the two conditions drift apart, the query either references an
                ' undeclared variable or sends an unused parameter.
                If _DateFilter.Enabled Then PaymentStatusFilter &= " and documentsview.movedate between @fromdate and @todate"

                If _ClientCode <> 0 Then PaymentStatusFilter &= " and sidecode=@clientcode"

                ' Keeps documents whose client is in branch -1 or in the user's branch. The
                ' parameter is added only when UserBranchCode is nonzero.
                If UserBranchCode <> 0 Then PaymentStatusFilter &= " and sidecode in (select serial from clients where branch in (-1,@userbranch))"

                If _SalesMan <> 0 Then
                    If _ShowAllSalesMenSubAccounts Then
                        ' Matches by treecode prefix. A salesman with treecode "01" brings in
                        ' every salesman whose treecode starts with "01", such as "0103", as well
                        ' as himself.
                        PaymentStatusFilter &= " and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=@salesman) + '%')"
                    Else
                        PaymentStatusFilter &= " and salesman=@salesman"
                    End If
                End If

                ' The only concatenated values are the constant doc type list and fixed clause
                ' text. Every caller-supplied value reaches the server as a parameter.
                GetClient = New SqlClient.SqlDataAdapter("select code,movedate,duedate,doctype,net as invoice,lasttransdate,dbo.getinvoiceunpaid(serial) as unpaid,sidecode from documentsview where doctype in (" & b & ")" & PaymentStatusFilter & " order by movedate", DBConnection)
                Using GetClient
                    With GetClient.SelectCommand.Parameters
                        ' The colon keeps both AddWithValue calls inside the single-line If, so
                        ' both dates are added together or not at all.
                        If _DateFilter.Enabled Then .AddWithValue("@fromdate", _DateFilter.FromDate) : .AddWithValue("@todate", _DateFilter.ToDate)
                        If _ClientCode <> 0 Then .AddWithValue("@clientcode", _ClientCode)
                        If UserBranchCode <> 0 Then .AddWithValue("@userbranch", UserBranchCode)
                        If _SalesMan <> 0 Then .AddWithValue("@salesman", _SalesMan)
                    End With
                    GetClient.Fill(GetSalesDocumentsAgingReportRet)
                End Using
            Catch ex As Exception
                ' The exception is logged rather than rethrown, and the returned table may be
                ' empty or hold whatever rows were read before the failure.
                Dim ErrString As String = ex.ToString
                LogError(ErrString)
                GetSalesDocumentsAgingReportRet.TableName = "err"
            End Try
        End Using
        Return GetSalesDocumentsAgingReportRet
    End Function
    ''' <summary>
    ''' gets DataTable for  clients with their balances (Serial,balance)
    ''' </summary>
    ''' <returns>Serial,balance</returns>
    Public Shared Function GetClientsBalances(Optional ByVal City As Integer = 0, Optional ByVal Area As Integer = 0, Optional ByVal ClientType As Integer = 0, Optional ByVal TillDate As Integer = 0, Optional ByVal BranchCode As Integer = 0, Optional SalesMan As Integer = 0, Optional ConStr As String = "", Optional _ClientSerial As Integer = 0, Optional _ShowAllSubSalesMen As Boolean = False) As DataTable

        Dim GetClientsBalancesRet As DataTable = New DataTable("d")
        Dim GetClient As SqlClient.SqlDataAdapter

        ' IIf evaluates both branches, so GetConStr() is called even when a connection string is
        ' passed. The passed string is used whenever it is not blank.
        Using c As New SqlClient.SqlConnection(CStr(IIf(ConStr.Trim.Length = 0, GetConStr(), ConStr)))
            Using cmd As New SqlClient.SqlCommand("", c)
                ' Starting the builder with "status=1" limits the result to status-1 clients and
                ' lets every later filter begin with " and ".
                Dim whereclause As New System.Text.StringBuilder("status=1")
                With whereclause
                    ' Each single-line If adds its clause and its parameter together. Zero in any
                    ' filter argument skips that filter.
                    If UserBranchCode <> 0 Then .Append(" and branch in (-1,@userbranch)") : cmd.Parameters.AddWithValue("@userbranch", UserBranchCode)
                    If _ClientSerial <> 0 Then .Append(" and serial=" & "@serial") : cmd.Parameters.AddWithValue("@serial", _ClientSerial)
                    If BranchCode <> 0 Then .Append(" and branch=" & "@branchcode") : cmd.Parameters.AddWithValue("@branchcode", BranchCode)
                    If City <> 0 Then .Append(" and city=" & "@city") : cmd.Parameters.AddWithValue("@city", City)
                    If Area <> 0 Then
                        .Append(" and area in (Select serial from areas where treecode like (select treecode from areas where serial=" & "@area) + '%')")
                        cmd.Parameters.AddWithValue("@area", Area)
                    End If
                    ' A client matches when its own ctype falls in the subtree of @ctype, or when
                    ' View_ClientsRelatedCtypes links it to a type in that subtree. The single
                    ' @ctype parameter serves both references.
                    If ClientType <> 0 Then
                        .Append(" and (")
                        .Append("(ctype in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=" & "@ctype) + '%'))")
                        .Append(" or ")
                        .Append("(")
                        .Append("serial in (")
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=" & "@ctype) + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                        cmd.Parameters.AddWithValue("@ctype", ClientType)
                    End If

                    ' The parameter is added once, outside the branch, because both clause forms
                    ' use @salesman.
                    If SalesMan <> 0 Then
                        If _ShowAllSubSalesMen Then
                            .Append(" and salesman in (Select serial from salesmen where treecode like (select treecode from salesmen where serial=" & "@salesman) + '%')")
                        Else
                            .Append(" and salesman=" & "@salesman")
                        End If
                        cmd.Parameters.AddWithValue("@salesman", SalesMan)
                    End If

                End With
                ' A TillDate of 0 passes the fixed bound 999999 to GetClientBalanceOn in place of
                ' a parameter. Any other value is sent as @tilldate.
                If TillDate = 0 Then
                    cmd.CommandText = "select serial,dbo.GetClientBalanceOn(serial,999999) as balance from clients where " & whereclause.ToString & " order by name"
                Else
                    cmd.CommandText = "select serial,dbo.GetClientBalanceOn(serial,@tilldate) as balance from clients where " & whereclause.ToString & " order by name"
                    cmd.Parameters.AddWithValue("@tilldate", TillDate)
                End If
                GetClient = New SqlClient.SqlDataAdapter(cmd)

                Using GetClient
                    ' On success the filled table is returned from inside the nested Using blocks,
                    ' which still dispose the adapter, command and connection. On failure the
                    ' error text goes to ThrowError and the function returns Nothing.
                    Try
                        GetClient.Fill(GetClientsBalancesRet)
                        Return GetClientsBalancesRet

                    Catch ex As Exception
                        SharedFunctions.ThrowError(ex.ToString)
                        Return Nothing
                    End Try
                End Using
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Pivots per-currency client balances into one row per client, with one Decimal column per
    ''' currency named "c" plus the coin serial. AccountsCache_ and CoinsCache_ supply the account
    ''' and currency names through GetDataBySerial. Returns Nothing after logging on failure.
    ''' </summary>
    Public Shared Function GetClientsBalances_AllCurrencies(ByVal TillDate_ As Integer, ByVal BranchFilter_ As Integer, ByVal AccountsCache_ As DataTable, ByVal CoinsCache_ As DataTable, ByVal ShowActiveAccountsOnly_ As Boolean) As DataTable

        Using Connection As New SqlClient.SqlConnection(GetConStr)
            Try
                ' Each amount is converted by dividing by coinrate, with numerator and denominator
                ' both scaled by @P, so the ratio is unchanged. For example, invoices 500 at rate
                ' 2 gives 500000/2000 = 250. The balance b is invoices minus payments, discount
                ' and returned, summed up to and including TillDate_.
                Using da As New SqlClient.SqlDataAdapter("select m.client as Serial,m.coin,sum(((m.invoices*@P)/(m.coinrate*@P))-((m.payments*@P)/(m.coinrate*@P))-((m.discount*@P)/(m.coinrate*@P))-((m.returned*@P)/(m.coinrate*@P))) as b from cmoves m inner join clients c on c.serial=m.client where m.movedate <=@TillDate", Connection)
                    Dim comm As SqlClient.SqlCommand = da.SelectCommand
                    If BranchFilter_ <> 0 Then
                        comm.CommandText &= " and c.branch=@branch"
                    End If
                    If ShowActiveAccountsOnly_ Then
                        ' When ShowActiveAccountsOnly_ is set, only clients with status 1 are
                        ' included. The value is a literal, so no parameter is needed.
                        comm.CommandText &= " and c.status=" & 1
                    End If

                    With comm.Parameters
                        .AddWithValue("@P", 1000)
                        .AddWithValue("@tilldate", TillDate_)
                        If BranchFilter_ <> 0 Then
                            .AddWithValue("@branch", BranchFilter_)
                        End If
                    End With
                    ' The group by has to be appended after every optional where condition,
                    ' because those conditions are added to the end of the text.
                    comm.CommandText &= " group by m.client,m.coin"
                    Dim IntermediateTable_ As New DataTable("d")
                    ' The With block on the parameters does nothing here. Fill runs the finished
                    ' command once to load the per-client, per-coin sums.
                    With da.SelectCommand.Parameters
                        da.Fill(IntermediateTable_)

                    End With

                    Dim RetDt As New DataTable("D")
                    With RetDt.Columns
                        .Add("name", GetType(String)).Caption = MC_Translation.Fields_Common_use.Accountname()
                        .Add("serial", GetType(Integer))
                        ' Adds one column for each row GetUniqueTable returns for the coin field.
                        ' Coin 3 becomes column "c3" with default 0 and the currency name as its
                        ' caption.
                        For Each r As DataRow In GetUniqueTable(IntermediateTable_, "coin").Rows
                            With .Add("c" & r.Item(0), GetType(Decimal))
                                .DefaultValue = 0
                                .Caption = GetDataBySerial(CInt(r.Item(0)), CoinsCache_, "name")
                            End With
                        Next
                    End With
                    ' Builds one output row for each row GetUniqueTable returns for the serial
                    ' field, and fills in the name from the accounts cache.
                    For Each CurrentUiqueiRecord As DataRow In GetUniqueTable(IntermediateTable_, "serial").Rows
                        Dim r As DataRow = RetDt.NewRow
                        r.Item("serial") = CurrentUiqueiRecord.Item(0)
                        r.Item("name") = GetDataBySerial(CInt(r.Item("serial")), AccountsCache_, "name")
                        For Each c As DataColumn In RetDt.Columns
                            ' The only columns starting with "c" are the coin columns, because the
                            ' other two are "name" and "serial".
                            If c.ColumnName.StartsWith("c") Then
                                ' Replace removes every "c", turning "c12" into 12.
                                Dim CoinSerial As Integer = CInt(c.ColumnName.Replace("c", ""))
                                With IntermediateTable_.DefaultView
                                    ' Resets the view filter for every client-and-coin cell. A
                                    ' client with moves only in coin 1 gets c1 = its summed b and
                                    ' every other coin column set to 0.
                                    .RowFilter = "serial=" & CurrentUiqueiRecord.Item("serial") & " and coin=" & CoinSerial
                                    If .Count > 0 Then
                                        r.Item(c.ColumnName) = .Item(0).Item("b")
                                    Else
                                        r.Item(c.ColumnName) = 0
                                    End If
                                End With
                            End If

                        Next
                        RetDt.Rows.Add(r)
                    Next
                    ' Marks the added rows unchanged, so the returned table carries no pending
                    ' additions.
                    RetDt.AcceptChanges()
                    Return RetDt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @reportsdb.GetClientsBalances_AllCurrencies")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Reads current balances from clientsbalances for clients with status 1, together with each
    ''' client's checks under collection and rejected checks. ClientID filters only when it is above
    ''' 0. Client type matches only the ctype subtree, without the related-types link that
    ''' GetClientsBalances uses, and the salesman filter is exact.
    ''' </summary>
    Public Shared Function GetClientsActualBalances(Optional ByVal City As Integer = 0, Optional ByVal Area As Integer = 0, Optional ByVal ClientType As Integer = 0, Optional ByVal BranchCode As Integer = 0, Optional SalesMan As Integer = 0, Optional ByVal ClientID As Integer = 0) As DataTable
        Dim GetBalance As SqlClient.SqlDataAdapter
        Dim GetTable As DataTable = New DataTable()
        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try
                Using GetBalanceCommand As New SqlClient.SqlCommand("", DBConnection)

                    Dim WhereClause As String = "status=1"

                    If UserBranchCode <> 0 Then WhereClause &= " and branch in (-1,@userbranch)" : GetBalanceCommand.Parameters.AddWithValue("@userbranch", UserBranchCode)
                    If ClientID > 0 Then WhereClause &= " and serial=" & "@serial" : GetBalanceCommand.Parameters.AddWithValue("@serial", ClientID)
                    If BranchCode <> 0 Then WhereClause &= " and branch=" & "@branchcode" : GetBalanceCommand.Parameters.AddWithValue("@branchcode", BranchCode)
                    If City <> 0 Then WhereClause &= " and city=" & "@city" : GetBalanceCommand.Parameters.AddWithValue("@city", City)
                    If Area <> 0 Then WhereClause &= " and area in (Select serial from areas where treecode like (select treecode from areas where serial=" & "@area) + '%')" : GetBalanceCommand.Parameters.AddWithValue("@area", Area)
                    If ClientType <> 0 Then WhereClause &= " and ctype in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=" & "@ctype) + '%')" : GetBalanceCommand.Parameters.AddWithValue("@ctype", ClientType)
                    If SalesMan <> 0 Then WhereClause &= " and salesman=" & "@salesman" : GetBalanceCommand.Parameters.AddWithValue("@salesman", SalesMan)

                    GetBalanceCommand.CommandText = "select serial,balance,dbo.getclientunderchecks(serial) as undercollection,dbo.getclientrejectedchecks(serial) as rejected from clientsbalances where " & WhereClause & " order by name"
                    GetBalance = New SqlClient.SqlDataAdapter(GetBalanceCommand)
                    GetBalance.Fill(GetTable)


                End Using

                ' The table is returned after the command's Using block has ended. The
                ' connection's Using block disposes the connection when Return leaves it.
                Return GetTable
            Catch ex As Exception
                ' The error text is passed to ThrowError with the method tag appended, and the
                ' function then returns Nothing.
                ThrowError(ex.ToString & " :: @reportsdb.GetActualClientsBalances")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Lists client check payments in an inclusive date range, each with the document its cmoves
    ''' row points to. The left join keeps payments with no linked document; those rows get
    ''' docserial 0 and no doccode or doctype. amount is cmoves.payments.
    ''' </summary>
    Public Shared Function GetClientsChecksPaymentOverInvoiceRevisionReport(ByVal FromDate As Integer, ByVal ToDate As Integer, Optional ByVal Client As Integer = 0) As DataTable
        Dim GetChecksRet As New DataTable("d")
        Dim Report As SqlClient.SqlDataAdapter
        Using DBConnection As New SqlClient.SqlConnection(GetConStr)
            Dim c As New SqlClient.SqlCommand("select guards.serial,guards.movedate,guards.code as moveno,guards.sidecode,documents.code as doccode,documents.doctype,isnull(documents.serial,0) as docserial,cmoves.payments  as amount from (guards inner join cmoves on cmoves.guard=guards.serial) left join documents on documents.serial=cmoves.document where guards.movecode=@movecode and guards.movedate between @startx and @endx", DBConnection)

            With c.Parameters
                ' Restricts guards to the client-check-payment move code from
                ' EnumRecGuardsMovesCodes.
                .AddWithValue("movecode", SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks)
                .AddWithValue("@startx", FromDate)
                .AddWithValue("@endx", ToDate)

                If Client <> 0 Then
                    c.CommandText &= " and guards.sidecode=@sidecode"
                    .AddWithValue("@sidecode", Client)
                End If
            End With

            ' The client clause must come before this order by, which is why it is appended first.
            c.CommandText &= " order by guards.movedate,guards.code"
            Try
                Report = New SqlClient.SqlDataAdapter(c)
                Using Report
                    Report.Fill(GetChecksRet)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                ' After logging and calling Connerror, the function still returns the table named
                ' "d", possibly empty. Callers cannot tell a failure from an empty result by the
                ' table name.
                Connerror("")
            End Try
        End Using
        Return GetChecksRet
    End Function

    ''' <summary>
    ''' Mirrors the check version but reads safemoves linked through cmoves.safemove, so both
    ''' revision reports return the same columns. Errors are handled the same way.
    ''' </summary>
    Public Shared Function GetClientsCashPaymentOverInvoiceRevisionReport(ByVal FromDate As Integer, ByVal ToDate As Integer, Optional ByVal Client As Integer = 0) As DataTable
        Dim GetChecksRet As New DataTable("d")
        Dim Report As SqlClient.SqlDataAdapter
        Using DBConnection As New SqlClient.SqlConnection(GetConStr)
            Dim c As New SqlClient.SqlCommand("select safemoves.serial,safemoves.movedate,safemoves.code as moveno,safemoves.sidecode,documents.code as doccode,documents.doctype,isnull(documents.serial,0) as docserial,cmoves.payments  as amount from (safemoves inner join cmoves on cmoves.safemove=safemoves.serial) left join documents on documents.serial=cmoves.document where safemoves.movecode=@movecode and safemoves.movedate between @startx and @endx", DBConnection)

            With c.Parameters
                ' Restricts safemoves to the Clients code from EnumSafeMovesCodes.
                .AddWithValue("movecode", SystemEnums.EnumSafeMovesCodes.Clients)
                .AddWithValue("@startx", FromDate)
                .AddWithValue("@endx", ToDate)

                If Client <> 0 Then
                    c.CommandText &= " and safemoves.sidecode=@sidecode"
                    .AddWithValue("@sidecode", Client)
                End If
            End With

            c.CommandText &= " order by safemoves.movedate,safemoves.code"
            Try
                Report = New SqlClient.SqlDataAdapter(c)
                Using Report
                    Report.Fill(GetChecksRet)
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Connerror("")
            End Try
        End Using
        Return GetChecksRet
    End Function

    ''' <summary>
    ''' Returns status-1 clients that have no cmoves row with movecode 1 in the inclusive date
    ''' range. The name column is included only when ShowClientName is set. City and area filter
    ''' only when their codes are above 0.
    ''' </summary>
    Public Shared Function GetClientsWithoutBusinessReport(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal ShowClientName As Boolean, ByVal CityCode As Integer, ByVal AreaCode As Integer, ByVal CtypeCode As Integer) As DataTable
        Dim GetClientsWithoutBusinessReportRet As DataTable = New DataTable("d")
        Dim Report As SqlClient.SqlDataAdapter
        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try
                ' Builds the same two-way client type clause as GetClientsBalances, prefixed with
                ' the clients table name because this query selects from clients directly.
                Dim ctypefilter As New StringBuilder("")
                With ctypefilter
                    If CtypeCode <> 0 Then
                        .Append(" and (")
                        .Append("(clients.ctype in (Select serial from ctypes where treecode like (select treecode from ctypes where serial=" & "@ctype) + '%'))")
                        .Append(" or ")
                        .Append("(")
                        .Append("clients.serial in (")
                        .Append("select client from View_ClientsRelatedCtypes v where v.treecode like (select treecode from ctypes where serial=" & "@ctype) + '%'")
                        .Append(")")
                        .Append(")")
                        .Append(")")
                    End If
                End With
                ' Each IIf fragment must match a parameter added below under the same test. City
                ' and area use > 0 in both places, and the branch uses <> 0 in both places.
                Using c As New SqlClient.SqlCommand("select serial" & CStr(IIf(ShowClientName, ",name", "")) & " from clients where status=1 and serial not in (select client from cmoves where movecode=1 and movedate between @startx and @endx)" & CStr(IIf(CityCode > 0, " and city=@city", "")) & CStr(IIf(AreaCode > 0, " and area in (Select serial from areas where treecode like (select treecode from areas where serial=@area) + '%')", "")) & CStr(IIf(UserBranchCode = 0, "", " and branch in (-1,@userbranch)")) & ctypefilter.ToString, DBConnection)
                    With c.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If CityCode > 0 Then
                            .AddWithValue("@city", CityCode)
                        End If
                        If AreaCode > 0 Then
                            .AddWithValue("@area", AreaCode)
                        End If
                        If CtypeCode > 0 Then
                            .AddWithValue("@ctype", CtypeCode)
                        End If
                        If UserBranchCode <> 0 Then
                            .AddWithValue("@userbranch", UserBranchCode)
                        End If
                    End With
                    Report = New SqlClient.SqlDataAdapter(c)
                    Using Report
                        Report.Fill(GetClientsWithoutBusinessReportRet)
                        Return GetClientsWithoutBusinessReportRet
                    End Using
                End Using
            Catch ex2 As Exception
                ' After ThrowError the function returns Nothing, so a caller that continues must
                ' handle a null table.
                ThrowError(ex2.ToString)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns each client's opening balance, read from the invoices field of cmoves rows with
    ''' movecode -1, along with the move date. No parameters are used. On failure the table is
    ''' renamed "err".
    ''' </summary>
    Public Shared Function GetClientsStartingBalanceReport() As DataTable
        Dim GetClientsStartingBalanceReportRet As DataTable = New DataTable("d")
        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try
                Using Report As New SqlClient.SqlDataAdapter("select clients.serial,cmoves.invoices as b,cmoves.movedate from cmoves inner join clients on clients.serial=cmoves.client where cmoves.movecode=" & -1, DBConnection)
                    Report.Fill(GetClientsStartingBalanceReportRet)
                End Using

            Catch ex As Exception
                'error
                Dim ErrString As String = ex.ToString
                LogError(ErrString)
                GetClientsStartingBalanceReportRet.TableName = "err"
            End Try

        End Using
        Return GetClientsStartingBalanceReportRet
    End Function

    ''' <summary>
    ''' Pairs sales documents of doctype 4 or 8 in the inclusive date range with their TaxesDiscount
    ''' cmoves rows through sourcedoc, adding the client's tax and commercial numbers. amount is net
    ''' minus sales taxes.
    ''' </summary>
    Public Shared Function GetSalesTaxesDiscountLegalReportFullDataTable(ByVal FromDate As Integer, ByVal ToDate As Integer) As DataTable
        Dim GetSalesTaxesDiscountLegalReportRet As DataTable = New DataTable("d")

        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try

                Using Report As New SqlClient.SqlCommand("select cmoves.recno,cmoves.discount,clients.name,clients.taxesno,clients.commercialno,documentsview.net-documentsview.salestaxes as amount,documentsview.code,cmoves.movedate from (documentsview inner join clients on clients.serial=documentsview.sidecode) inner join cmoves on cmoves.sourcedoc=documentsview.serial where documentsview.doctype in (4,8) and cmoves.movecode=@movecode and documentsview.movedate between @startx and @endx order by documentsview.movedate", DBConnection)
                    With Report.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.TaxesDiscount)
                    End With
                    Dim DA As New SqlClient.SqlDataAdapter(Report)
                    Using DA
                        DA.Fill(GetSalesTaxesDiscountLegalReportRet)
                    End Using
                End Using
            Catch ex As Exception
                'error
                Dim ErrStr As String = ex.ToString & " ::Source: ReportsDB.GetSalesTaxesDiscountLegalReportFullDataTable"
                LogError(ErrStr)
                ' Setting the result to Nothing makes the Return below hand back Nothing on
                ' failure, not a partial table.
                GetSalesTaxesDiscountLegalReportRet = Nothing
            End Try
        End Using
        Return GetSalesTaxesDiscountLegalReportRet
    End Function

    ''' <summary>
    ''' Sales Orders Revision Report//>Over SalesOrder Revision Report
    ''' </summary>
    Public Shared Function GetRevisionReport_ItemsOutByMistakeOverSalesOrders_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _StoreCode As Integer) As DataTable
        ' Finds items-out lines (doctype 1) whose document is based on another document and whose
        ' item code does not appear in the docs lines of that base document. Each row carries the
        ' code of the base document, read by a subquery. The store filter applies only when
        ' _StoreCode is nonzero. Rows are sorted by date, then by move serial descending within a
        ' date.
        Using DBConnection As New SqlClient.SqlConnection(GetConStr())
            Try
                Using SCMD As New SqlClient.SqlCommand("select d.movedate,d.Code as ItemsoutDocCode,i.itemcode,i.qtyout,(select code from documents where serial=d.basedocument) as SalesOrderDocCode from itemmoves i inner join documents d on d.serial=i.document where d.doctype=1 and d.basedocument>0 and i.itemcode not in (select docs.itemcode from docs where document=d.basedocument) and i.movedate between @startx and @endx" & CStr(IIf(_StoreCode = 0, "", " and i.store=@store")) & " order by i.movedate,i.serial desc", DBConnection)
                    With SCMD.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                        If _StoreCode <> 0 Then
                            .AddWithValue("@store", _StoreCode)
                        End If

                    End With
                    Dim DT As New DataTable("d")
                    Using DA As New SqlClient.SqlDataAdapter(SCMD)
                        DA.Fill(DT)
                    End Using
                    ' The table is returned from inside the Using blocks, which still dispose the
                    ' command and connection. A failure is logged and returns Nothing.
                    Return DT
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: ReportsDB.GetRevisionReport_ItemsOutByMistakeOverSalesOrders_DataTable")
                Return Nothing
            End Try

        End Using
    End Function


End Class
