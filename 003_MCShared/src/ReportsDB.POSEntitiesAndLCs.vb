' Builds report DataTables from SQL Server queries for point-of-sale cash closings and documents,
' an entity-by-custom-field matrix, and LC balances and statements. Each function takes its
' connection string from GetConStr and fills a DataTable through a SqlDataAdapter. Some functions
' then reshape the rows in memory before returning the table. Dates arrive as integers and are
' compared directly with the movedate columns. On any exception a function logs the exception text
' tagged with a function label through LogError and returns Nothing, so callers must check for
' Nothing before use.
Imports System.Data
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine

Partial Public Class ReportsDB
#Region "POS"
    ''' <summary>
    ''' Returns one row per POS client-payment safe move in the date range, with summed payments and
    ''' discounts, and splits the discount sign into two positive columns. For example, discounts 15
    ''' gives shortage 15 and surplus 0, and discounts -7 gives shortage 0 and surplus 7.
    ''' </summary>
    Public Shared Function GetPOSReviseReport_CashClosingBalance(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, Optional ByVal PosAccount_ As Integer = 0) As DataTable
        Using c As New SqlClient.SqlConnection(GetConStr)
            Try
                'Get cash
                Dim strCommand As New System.Text.StringBuilder("select s.code,s.pos,c.safemove,c.movedate,SUM(c.payments) as payments,SUM(c.discount) as discounts from cmoves as c inner join safemoves s on s.serial=c.safemove")
                With strCommand
                    ' pos<>0 keeps only moves tied to a POS, and between includes both the start
                    ' and end dates.
                    .Append(" where s.pos<>0 and s.movecode=@ClientPaymentEnum and s.movedate between @startx and @endx")
                    ' PosAccount_ = 0 means all POS accounts. The @pos clause here and the @Pos
                    ' parameter below are added under the same test, so they must stay in step.
                    If PosAccount_ <> 0 Then
                        .Append(" and s.pos=@pos")
                    End If
                    .Append(" group by s.code,s.pos,c.safemove,c.movedate")
                End With


                Using da As New SqlClient.SqlDataAdapter(strCommand.ToString, c)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", FromDate_)
                        .AddWithValue("@endx", ToDate_)
                        .AddWithValue("@clientpaymentenum", SystemEnums.EnumSafeMovesCodes.Clients)
                        If PosAccount_ <> 0 Then .AddWithValue("@Pos", PosAccount_)
                    End With

                    Dim d As New DataTable("D")

                    da.Fill(d)

                    With d.Columns
                        ' These columns are added after Fill, so DefaultValue applies only to rows
                        ' created later; the loop below sets existing rows explicitly.
                        .Add("shortage", GetType(Decimal)).DefaultValue = 0
                        .Add("surplus", GetType(Decimal)).DefaultValue = 0
                    End With

                    Dim row As DataRow
                    For Each row In d.Rows

                        row("shortage") = 0
                        row("surplus") = 0
                        ' A positive discount counts as a shortage and a negative one as a
                        ' surplus. A zero discount leaves both columns at 0.
                        If row("discounts") > 0 Then
                            row("shortage") = row("discounts")
                        ElseIf row("discounts") < 0 Then
                            row("surplus") = row("discounts") * -1
                        End If
                    Next
                    ' Marks the computed values as unchanged, so the returned table carries no
                    ' pending edits.
                    d.AcceptChanges()
                    Return d
                End Using

            Catch ex As Exception
                Dim Opr As String = ex.ToString & " ::@ReportsDB.GetPOSReviseReport_CashClosingBalance"
                LogError(Opr)
                Return Nothing
            End Try
        End Using

    End Function


    ''' <summary>
    ''' Lists the documents of one POS in the date range, oldest first. Each document carries its
    ''' linked safe move; the left join keeps documents that have none, and for those isnull reports
    ''' safemovecode 0.
    ''' </summary>
    Public Shared Function GetPOSDocumentsReviseReport_DataTable(ByVal _POS As Integer, ByVal _FromDate As Integer, ByVal _toDate As Integer) As DataTable
        Using c As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim d As New DataTable("d")
                ' The integer arguments are written straight into the SQL text as numbers rather
                ' than passed as parameters.
                Using da As New SqlClient.SqlDataAdapter("select d.code as doccode,d.doctype,d.movedate as docdate,d.sidecode,d.amount,d.discount,d.additions,d.salestaxes,d.visatype,d.servernow as docservernow,isnull(s.code,0) as safemovecode,s.servernow as safemoveservernow,s.movedate as safemovedate from documents d left join safemoves s on d.safemove=s.serial where d.pos=" & _POS & " and d.movedate between " & _FromDate & " and " & _toDate & " order by d.movedate", c)
                    da.Fill(d)
                End Using
                Return d
            Catch ex As Exception
                Dim Opr As String = ex.ToString & " :: @ReportsDB.GetPOSDocumentsReviseReport_DataTable"
                LogError(Opr)
                Return Nothing
            End Try
        End Using
    End Function

#End Region

#Region "Entities Matrix Advanced View"
    ''' <summary>
    ''' Builds a matrix with one row per entity from _SideCodeCacheTable, sorted by name. It adds
    ''' one string column per custom field that has stored values, named "dcol" plus the field
    ''' serial. Each cell holds that entity's value, formatted by the field's data type; cells
    ''' without a value stay "".
    ''' </summary>
    Public Shared Function GetFullEntities_CustomFieldsMatrixReportDataTable(ByVal _EntityType As SystemEnums.EnumEntityType, ByVal _ShowActiveEntitiesOnly As Boolean, ByVal _ShowActivefieldsOnly As Boolean, ByVal _SideCodeCacheTable As DataTable, ByVal _CustomFieldTemplatesCache As DataTable) As DataTable
        Using c As New SqlClient.SqlConnection(GetConStr)
            Try
                'Get All Custom Fields
                Dim FullCustomFields As DataTable
                ' The inner join to the templates is there so the optional template status filter
                ' can be applied.
                Using cmd As New SqlClient.SqlCommand("select C.sidecode,c.fieldvalue,c.datatype,c.customfield from CustomFields c inner join customfieldstemplates t on t.serial=c.customfield where c.entitytype=@entitytype", c)
                    With cmd.Parameters
                        .AddWithValue("@entitytype", _EntityType)
                        If _ShowActivefieldsOnly Then
                            ' Extending CommandText here still works because the command only runs
                            ' later, at Fill.
                            cmd.CommandText &= " and t.status=@status"
                            .AddWithValue("@status", SystemEnums.EnumStatus.Active)
                        End If
                    End With

                    FullCustomFields = New DataTable("d")
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(FullCustomFields)
                    End Using

                End Using

                'Create Report Dt COlumns
                Dim d As New DataTable("d")
                With d.Columns
                    Dim ColumName As String
                    Dim row As DataRow
                    .Add("serial", GetType(Integer))
                    .Add("name", GetType(String))

                    ' Each row from GetUniqueTable yields one column, using its first item as the
                    ' field serial; for example, serial 12 becomes column dcol12.
                    For Each row In GetUniqueTable(FullCustomFields, "customfield").Rows
                        ColumName = "dcol" & row(0)
                        .Add(ColumName, GetType(String))
                        With .Item(ColumName)
                            ' The caption is looked up from the template cache by serial. The ""
                            ' default is what any cell without a value keeps.
                            .Caption = GetDataBySerial(row(0), _CustomFieldTemplatesCache, "name")
                            .DefaultValue = ""
                        End With
                    Next

                End With

                Using v1 As New DataView(_SideCodeCacheTable)

                    With v1

                        ' Rows are added in this view's order, so the matrix comes out sorted by
                        ' entity name.
                        .Sort = "name"
                        If _ShowActiveEntitiesOnly Then
                            ' Needs a status column in the cache table; without the flag every
                            ' cached entity gets a row.
                            .RowFilter = "status=" & SystemEnums.EnumStatus.Active
                        End If
                        Dim r As DataRowView
                        Dim rr As DataRow
                        For Each r In v1
                            rr = d.NewRow

                            With rr
                                .Item("serial") = r("serial")
                                .Item("name") = r("name")

                                Dim col As DataColumn
                                Dim CustomFieldSerial As Integer
                                For Each col In d.Columns
                                    ' Only the custom-field columns carry the prefix, so serial
                                    ' and name are skipped here.
                                    If col.ColumnName.StartsWith("dcol") Then
                                        ' Recovers the field serial from the column name, for
                                        ' example dcol12 gives 12.
                                        CustomFieldSerial = Val(CInt(col.ColumnName.Replace("dcol", "")))
                                        If CustomFieldSerial > 0 Then
                                            With FullCustomFields.DefaultView
                                                ' The shared DefaultView is re-filtered for each
                                                ' entity and field pair. If several rows match, only
                                                ' the first is used.
                                                .RowFilter = "sidecode=" & r("serial") & " and customfield=" & CustomFieldSerial
                                                If .Count > 0 Then
                                                    Dim fieldrow As DataRowView = .Item(0)


                                                    ' A DBNull value leaves the cell at its "" default.
                                                    If Not IsDBNull(fieldrow("fieldvalue")) Then
                                                        Try
                                                            Select Case CInt(fieldrow("datatype"))
                                                                Case SystemEnums.EnumCustomFieldsDataTypes.YesNo
                                                                    ' YesNo fields show the Yes keyword only for 1; any
                                                                    ' other value shows No.
                                                                    If Val(fieldrow("fieldvalue")) = 1 Then
                                                                        rr.Item(col.ColumnName) = MC_SharedTranslation.MC_Translation.KeyWord_Yes
                                                                    Else : rr.Item(col.ColumnName) = MC_SharedTranslation.MC_Translation.KeyWord_No
                                                                    End If
                                                                Case SystemEnums.EnumCustomFieldsDataTypes.CustomDate
                                                                    ' CustomDate values are stored as integers and
                                                                    ' converted through getdate; non-numeric text leaves
                                                                    ' the cell empty.
                                                                    If IsNumeric(fieldrow("fieldvalue")) = True Then
                                                                        rr.Item(col.ColumnName) = getdate(Val(CInt(fieldrow("fieldvalue")))).ToString("d")
                                                                    End If
                                                                Case SystemEnums.EnumCustomFieldsDataTypes.Money
                                                                    ' Zero is written as "0.00" explicitly because the
                                                                    ' "#,##.00" pattern would render it as ".00". Other
                                                                    ' amounts are grouped, for example 1234.5 gives
                                                                    ' "1,234.50".
                                                                    If Val(fieldrow("fieldvalue")) = 0 Then
                                                                        rr.Item(col.ColumnName) = "0.00"
                                                                    Else : rr.Item(col.ColumnName) = Val(fieldrow("fieldvalue")).ToString("#,##.00")
                                                                    End If
                                                                Case Else
                                                                    rr.Item(col.ColumnName) = fieldrow("fieldvalue")
                                                            End Select
                                                        Catch ex As Exception
                                                            ' A value that fails conversion blanks only this
                                                            ' cell instead of failing the whole report.
                                                            rr.Item(col.ColumnName) = ""
                                                        End Try


                                                    End If

                                                End If

                                            End With
                                        End If
                                    End If

                                Next
                            End With

                            ' Every entity passing the view filter gets a row, even if it has no
                            ' custom values.
                            d.Rows.Add(rr)
                        Next

                    End With

                    d.AcceptChanges()
                    Return d
                End Using

            Catch ex As Exception
                Dim Opr As String = ex.ToString & " :: @ReportDB.GetFullEntities_CustomFieldsMatrixReportDataTable"
                LogError(Opr)
                Return Nothing
            End Try
        End Using

    End Function

#End Region

#Region "LCs"
    ''' <summary>
    ''' Returns one row per LC, ordered by name, with totals up to and including _TillDate. These
    ''' are four IMExpMoves category sums and a cost built from import purchase invoices based on
    ''' the LC. For example, amount 1000, additions 50, salestaxes 140 and discount 20 give cost
    ''' 1170.
    ''' </summary>
    Public Shared Function GetLCsBalancesReport_TillDate(ByVal _TillDate As Integer, ByVal _Supplier As Integer, ByVal _Coin As SoftexEngine.OptionalParameters.OptionalInteger, ByVal _IMContract As Integer, ByVal _LC As Integer, ByVal _LCStatusFilter As SystemEnums.EnumStatus) As DataTable
        Try

            Dim str As New System.Text.StringBuilder("select * from (")
            With str
                .Append("select lc.name,lc.status,lc.serial,c.supplier,c.coin,c.serial as contract")
                ' isnull turns an LC with no moves in a category into 0 instead of NULL.
                .Append(",isnull((select SUM(amount) from IMExpMoves where lc=lc.serial and IMExpClassType=@CatExpenses and movedate <=@TillDate),0) as expenses")
                .Append(",isnull((select SUM(amount) from IMExpMoves where lc=lc.serial and IMExpClassType=@CatSalesTaxes and movedate <=@TillDate),0) as salestaxes")
                .Append(",isnull((select SUM(amount) from IMExpMoves where lc=lc.serial and IMExpClassType=@CatIncomeTaxes and movedate <=@TillDate),0) as incometaxes")
                .Append(",isnull((select SUM(amount) from IMExpMoves where lc=lc.serial and IMExpClassType=@CatCustoms and movedate <=@TillDate),0) as customs")
                .Append(",isnull((select SUM(amount+Additions+salestaxes-discount) from documents where doctype=@ImportDocType and movedate<=@tillDate and basedocument=lc.serial),0) as cost")
                .Append(" from IMLCs lc inner join ImContracts c on c.serial=lc.imcontract")
                ' These filters extend the inner join's ON condition, which restricts rows the
                ' same way a WHERE would. Zero means no filter; coin uses the Enabled flag, so
                ' coin 0 can still be filtered on.
                If _Supplier <> 0 Then .Append(" and c.supplier=").Append(_Supplier)
                If _Coin.Enabled Then .Append(" and c.coin=").Append(_Coin.Value)
                If _IMContract <> 0 Then .Append(" and c.serial=").Append(_IMContract)
                If _LC <> 0 Then .Append(" and lc.serial=").Append(_LC)
                ' ShowAll skips the status condition entirely.
                If _LCStatusFilter <> SystemEnums.EnumStatus.ShowAll Then .Append(" and lc.status=").Append(_LCStatusFilter)
                .Append(") as tbl order by name")
            End With

            ' Given a connection string, the adapter opens and closes its own connection during
            ' Fill.
            Using da As New SqlClient.SqlDataAdapter(str.ToString, GetConStr)
                With da.SelectCommand.Parameters
                    .AddWithValue("@CatExpenses", IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses)
                    .AddWithValue("@CatCustoms", IMExpMoves_DAO.EnumIMExpMoves_Category.Customs)
                    .AddWithValue("@CatIncomeTaxes", IMExpMoves_DAO.EnumIMExpMoves_Category.IncomeTaxes)
                    .AddWithValue("@CatSalesTaxes", IMExpMoves_DAO.EnumIMExpMoves_Category.SalesTaxes)
                    .AddWithValue("@tilldate", _TillDate)
                    .AddWithValue("@ImportDocType", SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice)
                End With
                Dim d As New DataTable("d")
                da.Fill(d)
                Return d
            End Using
        Catch ex As Exception
            Dim Opr As String = ex.ToString & " :: @ReportsDB.GetLCsBalancesReport_TillDate"
            LogError(Opr)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Builds a running statement for one LC between two dates. It adds an opening-balance row from
    ''' earlier moves and keeps a running balance of expense minus valuein. Movetext gets a prefix
    ''' for two flag values. An empty category list means all categories.
    ''' </summary>
    Public Shared Function GetLCDetailedStatmentReport_DataTable(ByVal _LCSerial As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _IMExpensesClassesFilter_ZeroListShowAll As List(Of IMExpMoves_DAO.EnumIMExpMoves_Category)) As DataTable

        Using c As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim ClassCode As String
                ' An empty list turns the category filter off; otherwise each listed category goes
                ' into an IN clause after -1.
                Dim ShowAll As Boolean = IIf(_IMExpensesClassesFilter_ZeroListShowAll.Count = 0, True, False)
                ClassCode = ""
                If ShowAll = False Then
                    Dim DsStr As New System.Text.StringBuilder(" and imexpclasstype in (-1")
                    With DsStr
                        Dim Cat As IMExpMoves_DAO.EnumIMExpMoves_Category
                        For Each Cat In _IMExpensesClassesFilter_ZeroListShowAll
                            .Append(",").Append(Cat)
                        Next
                        .Append(")")
                    End With

                    ClassCode = DsStr.ToString
                    DsStr.Length = 0
                End If
                'Calculate Statment Start Balance
                Dim StartExpenses As Decimal = 0, StartValueIn As Decimal = 0

                ' The same ClassCode is appended here and to the range query, so the opening
                ' balance and the listed rows use the same categories.
                Using da As New SqlClient.SqlDataAdapter("select isnull(sum(expense),0) as expenses,isnull(sum(valuein),0) as valuein from View_LCs_DetailedStatments where lc=@lc and movedate<@fromdate" & ClassCode, c)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@lc", _LCSerial)
                        .AddWithValue("@fromdate", _FromDate)
                    End With

                    Dim d As New DataTable("d")
                    da.Fill(d)
                    ' An aggregate query returns a single row, and isnull makes both sums 0 when
                    ' no earlier moves exist.
                    If d.Rows.Count > 0 Then
                        StartExpenses = d.Rows(0).Item("expenses")
                        StartValueIn = d.Rows(0).Item("valuein")
                    End If
                End Using
                Dim dt As New DataTable("D")

                Using da As New SqlClient.SqlDataAdapter("Select * from View_LCs_DetailedStatments where lc=@lc and movedate between @fromdate and @todate" & ClassCode, c)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@lc", _LCSerial)
                        .AddWithValue("@fromdate", _FromDate)
                        .AddWithValue("@todate", _ToDate)
                    End With
                    da.Fill(dt)
                End Using
                'Insert Start Balance Row in dt
                If StartExpenses <> 0 Or StartValueIn <> 0 Then
                    Dim RR As DataRow
                    RR = dt.NewRow
                    With RR
                        .Item("expense") = StartExpenses
                        .Item("valuein") = StartValueIn
                        .Item("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance

                    End With
                    dt.Rows.Add(RR)
                End If

                With dt.Columns
                    .Add("balance", GetType(Decimal))
                    .Add("movedatestr", GetType(Date))
                End With
                ' Sorting by movedate, then valuein, sets the order in which the running balance
                ' accumulates. For example, an opening row with expense 500 and valuein 200 gives
                ' 300; a later expense of 100 gives 400; then valuein 150 gives 250.
                dt.DefaultView.Sort = "movedate,valuein"
                Dim FinalBalance As Decimal = 0
                Dim r As DataRowView
                ' The rows are edited through the sorted view, but the loop never changes movedate
                ' or valuein, so the iteration order stays stable.
                For Each r In dt.DefaultView
                    If Not IsDBNull(r.Item("movedate")) Then r.Item("movedatestr") = getdate(r.Item("movedate")).ToShortDateString
                    ' The balance accumulates row by row, so each row's value depends on every row
                    ' sorted before it.
                    FinalBalance += r.Item("expense") - r.Item("valuein")
                    r.Item("balance") = FinalBalance
                    If r.Item("flag").ToString.ToLower = "itemsin" Then
                        r.Item("movetext") = GetDocname(0, True) & " : " & r.Item("movetext")
                    ElseIf r.Item("flag").ToString.ToLower = "exworkinvoice" Then
                        r.Item("movetext") = GetDocname(SystemEnums.EnumDocTypes.ExWork_Invoice, True) & " : " & r.Item("movetext")
                    End If
                Next
                dt.AcceptChanges()
                ' ToTable returns a copy in the view's sort order that includes the added balance
                ' and movedatestr columns.
                Return dt.DefaultView.ToTable

            Catch ex As Exception
                Dim Opr As String = ex.ToString & " :: @ReportsDB.GetLCDetailedStatmentReport_DataTable"
                LogError(Opr)
                Return Nothing
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Returns one row per LC with statement moves on or before _ToDate, ordered by its first move
    ''' date. Each row has opening expense and valuein sums before _FromDate and the sums within the
    ''' range. Filter arguments of zero, or a disabled status, leave that filter off.
    ''' </summary>
    Public Shared Function GetLcsStatmentsSummaryReport_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _ImContract As Integer, ByVal _LcSerial As Integer, ByVal _Supplier As Integer, ByVal _Status As OptionalParameters.OptionalInteger) As DataTable
        Using c As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim str As New System.Text.StringBuilder("select * from (select imlcs.serial as lc,imlcs.name,ImContracts.name as ImContractName,imcontracts.supplier,IMLCs.status,IMLCs.imcontract")
                With str
                    ' StartDate is the LC's earliest move of any date, not limited by the range.
                    .Append(",(select min(movedate) from View_LCs_DetailedStatments where lc=imlcs.serial) as StartDate")
                    .Append(",(select ISNULL(sum(expense),0) from View_LCs_DetailedStatments where lc=IMLCs.serial and movedate<@fromdate) as StartExpenses")
                    .Append(",(select ISNULL(sum(valuein),0) from View_LCs_DetailedStatments where lc=IMLCs.serial and movedate<@fromdate) as StartValueIn")
                    .Append(",(select ISNULL(sum(expense),0) from View_LCs_DetailedStatments where lc=IMLCs.serial and movedate between @fromdate and @toDate) as Expenses")
                    .Append(",(select ISNULL(sum(valuein),0) from View_LCs_DetailedStatments where lc=IMLCs.serial and movedate between @fromdate and @toDate) as ValueIn")
                    .Append(" from IMLCs inner join ImContracts on ImContracts.serial=IMLCs.imcontract)derivedTbl")
                    ' Drops LCs that have no statement move up to @todate, including LCs with no
                    ' moves at all.
                    .Append(" where lc in (select lc from View_LCs_DetailedStatments where movedate<=@todate)")
                    If _ImContract <> 0 Then str.Append(" and imcontract=").Append(_ImContract)
                    If _LcSerial <> 0 Then str.Append(" and lc=").Append(_LcSerial)
                    If _Supplier <> 0 Then str.Append(" and supplier=").Append(_Supplier)
                    ' Status uses the Enabled flag, so a status value of 0 can still be filtered
                    ' on.
                    If _Status.Enabled Then .Append(" and status=").Append(_Status.Value)
                    .Append(" order by startdate")
                End With

                Dim dt As New DataTable("D")
                Using da As New SqlClient.SqlCommand(str.ToString, c)
                    ' The timeout is raised to 400 seconds because each LC runs five correlated
                    ' subqueries against the view.
                    da.CommandTimeout = 400
                    With da.Parameters
                        .AddWithValue("@fromdate", _FromDate)
                        .AddWithValue("@todate", _ToDate)
                    End With
                    Using dda As New SqlClient.SqlDataAdapter(da)
                        dda.Fill(dt)
                    End Using
                End Using
                Return dt
            Catch ex As Exception
                Dim Opr As String = ex.ToString & " :: @ReportsDB.GetLcsSummaryReport_DataTable"
                LogError(Opr)
                Return Nothing
            End Try

        End Using


    End Function

#End Region
End Class
