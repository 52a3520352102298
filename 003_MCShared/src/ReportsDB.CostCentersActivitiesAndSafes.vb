' Builds report tables for cost centers, activities, fixed assets, safes and points of sale. Each
' function queries SQL Server views and tables and returns an ADO.NET DataTable. Every function
' opens its own connection and builds its SQL from a fixed base. Optional filter fragments are
' appended only when a filter value is non-zero or a show flag is off, and any parameters bound
' must match the fragments actually added. The activity profit report is built on
' GetActivitiesTotalsRep and turns its grouped rows into one row per activity in memory. On
' failure the error is logged and signalled through the return value, which differs between
' functions: an empty table named "err", Nothing, or 0, while the safes balances report hands the
' error to ThrowError instead.
Imports MC_Shared.Data
Imports System.Data.SqlClient
Imports System.Math
Imports SoftexEngine
Imports SoftexEngine.OptionalParameters
Partial Public Class ReportsDB
#Region "Cost Center & Profits"
    ''' <summary>
    ''' Returns ccview rows whose integer movedate falls inside FromDate..ToDate, with both ends
    ''' included because of BETWEEN. The rows can be narrowed by cost center, record source,
    ''' cost/income side and branch. Move texts are optionally prefixed with a document name, and on
    ''' failure an empty table named "err" is returned.
    ''' </summary>
    Public Shared Function GetCostCenterDetailedTransReport(ByVal FromDate As Integer, ByVal ToDate As Integer, _
     ByVal CC As Integer, ByVal TransFilter As SystemEnums.EnumCostCenterRecordSource, ByVal ShowCost As Boolean, _
     ByVal ShowIncome As Boolean, ByVal ShapeMoveText As Boolean, ByVal _Branch As Integer, _
     ByVal _ShowSubAccounts As Boolean) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Dim tmpCCFilter As String = ""
                If CC <> 0 Then
                    If _ShowSubAccounts Then
                        ' With sub-accounts on, the filter keeps the chosen center and every
                        ' entity whose treecode begins with the chosen center's treecode, matched
                        ' by LIKE with a trailing '%'.
                        tmpCCFilter = " and cc in (Select serial from entities where treecode like (select treecode from entities where serial=@cc) + '%')"
                    Else
                        tmpCCFilter = " and cc=@cc"
                    End If
                End If
                ' ShowCost off drops rows with profit -1 and ShowIncome off drops rows with profit
                ' 1, so turning both off leaves only rows with any other profit value. The branch
                ' number is concatenated into the text, and rows whose entity branch is -1 are
                ' always kept alongside the chosen branch.
                Using cmd As New SqlCommand("select * from ccview where movedate between @startx and @endx" & tmpCCFilter & _
                 IIf(TransFilter = SystemEnums.EnumCostCenterRecordSource.Filter_All, "", " and costtype=@ctype") & _
                 IIf(ShowCost, "", " and profit<>-1") & IIf(ShowIncome, "", " and profit<>1") & IIf(_Branch = 0, _
                                                              "", " and cc in (select serial from entities where branch in (-1," & _
                                                              _Branch & "))") & " order by movedate", cn)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If CC <> 0 Then .AddWithValue("@cc", CC)
                        ' @ctype is bound only when the costtype clause was appended; a clause
                        ' without its parameter would make the query fail.
                        If TransFilter <> SystemEnums.EnumCostCenterRecordSource.Filter_All Then .AddWithValue("@ctype", TransFilter)
                    End With
                    Dim ccTable As New DataTable("d")
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(ccTable)
                    End Using
                    'change move text
                    If ShapeMoveText Then
                        ' Each listed source type gets its document name prepended, so a
                        ' Sales_Bill row with movetext "X" becomes "<sales invoice name>: X".
                        ' Journal entries and any source type not listed keep their text
                        ' unchanged.
                        For Each hRow As DataRow In ccTable.Rows
                            Select Case CInt(hRow("costtype"))
                                Case SystemEnums.EnumCostCenterRecordSource.Journal_Entry
                                Case SystemEnums.EnumCostCenterRecordSource.Purchase_Bill
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Purchase_Invoice, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Sales_Bill
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Sales_Invoice, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Branch_Request
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Branch_Request, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Branch_Response
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Branch_Response, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Sales_Order
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Sales_Order, True) & ": " & _
                                      hRow("movetext")
                            End Select
                        Next hRow
                        ' Accepting changes marks the rewritten rows as unchanged, so the text
                        ' edits are not reported as pending modifications by the returned table.
                        ccTable.AcceptChanges()
                    End If
                    Return ccTable
                End Using
            Catch ex As Exception
                ' Callers detect failure by the table name "err", since an empty table is returned
                ' rather than Nothing.
                LogError(ex.ToString)
                Return New DataTable("err")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Reads raw cctrans rows for the date range, with dates and branch concatenated into the SQL
    ''' text. Ordering by movedate and then serial gives a stable order within a day. On failure the
    ''' function also calls Connerror and returns an empty table named "err".
    ''' </summary>
    Public Shared Function GetCCTransDataTable(ByVal FromDate As Integer, ByVal ToDate As Integer, _
       ByVal _Branch As Integer) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Using da As New SqlDataAdapter("select * from cctrans" & " where movedate between " & FromDate & _
                                       " and " & ToDate & IIf(_Branch = 0, _
                                                              "", " and cc in (select serial from entities where branch in (-1," & _
                                                              _Branch & "))") & _
                                       " order by movedate,serial", cn)
                    Dim ccTable As New DataTable("d")
                    da.Fill(ccTable)
                    Return ccTable
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @Reportsdb.GetCCTransDataTable")
                Connerror("")
                Return New DataTable("err")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Counts every ccview row for exactly this cost center, with no date range and no
    ''' sub-accounts. The catch also returns 0, so a failure looks the same as a center with no
    ''' rows.
    ''' </summary>
    Public Shared Function GetCCTransCount(ByVal CC As Integer) As Integer
        Using cn As New SqlConnection(GetConStr)
            Try
                Using cmd As New SqlCommand("select count(*) from ccview where cc=@cc", cn)
                    With cmd.Parameters
                        .AddWithValue("@cc", CC)
                    End With
                    ' ExecuteScalar needs an open connection, unlike the adapter Fill calls
                    ' elsewhere that open and close it themselves.
                    cn.Open()
                    Dim tmp As Integer = CInt(cmd.ExecuteScalar)
                    cn.Close()
                    Return tmp
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @Reportsdb.GetCCTransCount")
                Return 0
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns one row per activity with its income total in qtyin and its cost total in qtyout.
    ''' Both sides are always requested from the totals query, and Nothing is passed through when
    ''' that query failed.
    ''' </summary>
    Public Shared Function GetActivitesProfitReport(ByVal FromDate As Integer, ByVal toDate As Integer, _
             ByVal ShowUnAllocatedRecords As Boolean, ByVal _Branch As Integer) As DataTable
        Using tmpDs As DataTable = GetActivitiesTotalsRep(FromDate, toDate, ShowUnAllocatedRecords, True, True, _Branch)
            If tmpDs Is Nothing Then Return Nothing
            ' The totals and the "activity" column are handed to GetUniqueTable, and the loop
            ' below fills qtyin/qtyout on each row it returns by summing the matching totals rows.
            Dim retTable As DataTable = GetUniqueTable(tmpDs, "activity")
            With retTable.Columns
                ' For an activity with grouped rows (5, 100, profit 1) and (5, 40, profit -1),
                ' qtyin becomes 100 and qtyout 40. When one side has no rows, Compute returns
                ' DBNull, whose ToString is "", and Val("") gives 0.
                .Add("qtyin", GetType(Decimal))
                .Add("qtyout", GetType(Decimal))
            End With
            'start the calcs
            For Each ccRow As DataRow In retTable.Rows
                'qty In
                ccRow("qtyin") = Val(tmpDs.Compute("sum(amount)", "profit=1 and activity=" & ccRow("activity")).ToString)
                'Qty Out
                ccRow("qtyout") = Val(tmpDs.Compute("sum(amount)", "profit=-1 and activity=" & ccRow("activity")).ToString)
            Next ccRow
            ' Clears the added-row state so the computed table is handed back as unchanged data.
            retTable.AcceptChanges()
            Return retTable
        End Using
    End Function
    ''' <summary>
    ''' Sums ccview amounts grouped by activity and profit, so each activity/profit pair yields at
    ''' most one row. Activity 0 is excluded unless unallocated records are requested. The branch
    ''' filter here checks the activity entity's branch, and Nothing is returned on error.
    ''' </summary>
    Public Shared Function GetActivitiesTotalsRep(ByVal FromDate As Integer, ByVal ToDate As Integer, _
             ByVal ShowUnAllocatedRecords As Boolean, ByVal ShowCost As Boolean, ByVal ShowIncome As Boolean, ByVal _Branch As Integer) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Using cmd As New SqlCommand("select activity,sum(amount) as amount,profit from ccview where movedate between @startx and @endx " & _
                IIf(ShowUnAllocatedRecords, "", " and activity<>0") & _
                IIf(ShowCost, "", " and profit<>-1") & IIf(ShowIncome, "", " and profit<>1") & _
                IIf(_Branch = 0, "", " and activity in (select serial from entities where branch in (-1," & _Branch & "))") & " group by activity,profit", cn)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                    End With
                    Using da As New SqlDataAdapter(cmd)
                        ' A timeout read from setup keys replaces the default, since this
                        ' aggregate may scan the whole date range of the view.
                        da.SelectCommand.CommandTimeout = SoftexSetupKeys.GetLongQueries_CommandTimeOut(GetConStr)
                        Dim cc As New DataTable("d")
                        da.Fill(cc)
                        Return cc
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Same query and text shaping as the cost center detail report, applied to the activity
    ''' column. Unlike that report, it returns Nothing on failure rather than an "err" table.
    ''' </summary>
    Public Shared Function GetActvitiesDetailedTransReport(ByVal FromDate As Integer, ByVal ToDate As Integer, _
       ByVal Activity As Integer, ByVal TransFilter As SystemEnums.EnumCostCenterRecordSource, _
       ByVal ShowCost As Boolean, ByVal ShowIncome As Boolean, ByVal ShapeMoveText As Boolean, _
       ByVal _Branch As Integer, ByVal _ShowSubAccounts As Boolean) As DataTable
        Using cn As New SqlConnection(GetConStr)
            Try
                Dim tmpActFilter As String = ""
                If Activity <> 0 Then
                    If _ShowSubAccounts Then
                        ' With sub-accounts on, the chosen activity and every entity whose
                        ' treecode starts with its treecode are included.
                        tmpActFilter = " and activity in (Select serial from entities where treecode like (select treecode from entities where serial=@activity) + '%')"
                    Else
                        tmpActFilter = " and activity=@activity"
                    End If
                End If
                Using cmd As New SqlCommand("select * from ccview where movedate between @startx and @endx" & tmpActFilter & _
                 IIf(TransFilter = SystemEnums.EnumCostCenterRecordSource.Filter_All, "", " and costtype=@ctype") & _
                 IIf(ShowCost, "", " and profit<>-1") & IIf(ShowIncome, "", " and profit<>1") & IIf(_Branch = 0, "", _
                                                              " and activity in (select serial from entities where branch in (-1," & _
                                                              _Branch & "))") & " order by movedate", cn)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        ' Parameters are bound only for clauses that were appended above, keeping
                        ' the SQL text and the parameter list in step.
                        If Activity <> 0 Then .AddWithValue("@activity", Activity)
                        If TransFilter <> SystemEnums.EnumCostCenterRecordSource.Filter_All Then .AddWithValue("@ctype", TransFilter)
                    End With
                    Dim ccTable As New DataTable("d")
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(ccTable)
                    End Using
                    'change move text
                    If ShapeMoveText Then
                        ' Applies the same per-source document-name prefix as the cost center
                        ' report; Journal_Entry rows and unlisted sources are left as they are.
                        For Each hRow As DataRow In ccTable.Rows
                            Select Case CInt(hRow("costtype"))
                                Case SystemEnums.EnumCostCenterRecordSource.Journal_Entry
                                Case SystemEnums.EnumCostCenterRecordSource.Purchase_Bill
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Purchase_Invoice, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Sales_Bill
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Sales_Invoice, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Branch_Request
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Branch_Request, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Branch_Response
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Branch_Response, True) & ": " & _
                                      hRow("movetext")
                                Case SystemEnums.EnumCostCenterRecordSource.Sales_Order
                                    hRow("movetext") = GetDocname(SystemEnums.EnumDocTypes.Sales_Order, True) & ": " & _
                                      hRow("movetext")
                            End Select
                        Next hRow
                        ccTable.AcceptChanges()
                    End If
                    Return ccTable
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Counts all ccview rows for exactly this activity across all dates; 0 is also returned on
    ''' failure.
    ''' </summary>
    Public Shared Function GetActivityTransCount(ByVal Activity As Integer) As Integer
        Using cn As New SqlConnection(GetConStr)
            Try
                Using cmd As New SqlCommand("select count(*) from ccview where activity=@activity", cn)
                    With cmd.Parameters
                        .AddWithValue("@activity", Activity)
                    End With
                    cn.Open()
                    Dim tmp As Integer = CInt(cmd.ExecuteScalar)
                    cn.Close()
                    Return tmp
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @Reportsdb.GetActivityTransCount")
                Return 0
            End Try
        End Using
    End Function
#End Region
#Region "Fixed Assets"
    ''' <summary>
    ''' Lists assets with their total value and their value on OnDate as computed by
    ''' dbo.getassetvalue. Only assets with a current value above zero are kept, and serials of 0 or
    ''' below are skipped. An AssetType of 0 or less means all types, and Nothing is returned on
    ''' error.
    ''' </summary>
    Public Shared Function FixedAssetsEvalDataTable(ByVal OnDate As Integer, ByVal AssetType As Integer) As DataTable
        Dim retTable As New DataTable("d")
        Using cn As New SqlConnection(GetConStr)
            Try
                Using cmd As New SqlCommand("select serial,totalvalue as realvalue,assetcurrentvalue as cvalue from (" & _
            "select serial,totalvalue,dbo.getassetvalue(serial,@movedate) as assetcurrentvalue from fixedassets" & _
             " where serial>0" & IIf(AssetType > 0, " and assettype=@assettype", "") & _
             ") derivedtbl where assetcurrentvalue > 0", cn)
                    With cmd.Parameters
                        .AddWithValue("@movedate", OnDate)
                        If AssetType > 0 Then
                            .AddWithValue("@assettype", AssetType)
                        End If
                    End With
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(retTable)
                        Return retTable
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
    End Function
#End Region
#Region "Safes & Banks & POSs"
    ''' <summary>
    ''' Returns each safe's starting-balance moves, with qtyin exposed as column b. Rows are limited
    ''' to the safes of the current user's branch, plus branch -1, when UserBranchCode is non-zero.
    ''' On failure the empty table is renamed "err".
    ''' </summary>
    Public Shared Function GetSafesStartingBalanceReport() As DataTable
        Dim retTable As New DataTable("d")
        Using cn As New SqlConnection(GetConStr)
            Try
                Using da As New SqlDataAdapter("select e.serial,m.qtyin as b,m.movedate" & _
     " from safemoves as m inner join safes as e on e.serial=m.safe where m.movecode=" & SystemEnums.EnumSafeMoveTypeForReports.Safe_Starting_Balance & _
                 IIf(UserBranchCode = 0, "", " and e.branch in (-1," & UserBranchCode & ")"), cn)
                    da.Fill(retTable)
                    Return retTable
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                retTable.TableName = "err"
                Return retTable
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Selects safemoves rows whose movecode, sidecode, check, bankmove and adjustment are all 0
    ''' within the date range. The rows are optionally limited to one safe and one POS. The safe
    ''' column is returned only when all safes are included, since for a single safe it would be
    ''' constant. [check] is bracketed because CHECK is a reserved word in T-SQL.
    ''' </summary>
    Public Shared Function GetSafesCashDifferencesReport(ByVal Safe As Integer, ByVal FromDate As Integer, _
           ByVal ToDate As Integer, ByVal POS As Integer) As DataTable
        Dim retTable As New DataTable("d")
        Using cn As New SqlConnection(GetConStr)
            Try
                Using da As New SqlDataAdapter("select movedate,movetext,code,qtyin,qtyout" & IIf(Safe = 0, ",safe", "") & _
             " from safemoves where movecode=0 and sidecode=0 and [check]=0 and bankmove=0 and adjustment=0 " & _
             "and movedate between " & FromDate & " and " & ToDate & IIf(Safe = 0, "", " and safe=" & Safe) & _
                 IIf(POS = 0, "", " and pos=" & POS) & " order by movedate,serial", cn)
                    da.Fill(retTable)
                    Return retTable
                End Using
            Catch ex As Exception
                retTable.TableName = "err"
                LogError(ex.ToString & " :: @ reportsdb.GetSafesCashDifferencesReport")
                Return retTable
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Lists non-zero discounts from cmoves, exposed as amount, whose linked safemoves row has a
    ''' POS above 0 and the POS sales entry move code. Safe 0 or POS 0 leaves that filter off, and
    ''' Nothing is returned on failure.
    ''' </summary>
    Public Shared Function GetPOSCashDifferencesReport(ByVal Safe As Integer, ByVal FromDate As Integer, _
     ByVal ToDate As Integer, ByVal POS As Integer) As DataTable
        Dim retTable As New DataTable("d")
        Using cn As New SqlConnection(GetConStr)
            Try
                Using da As New SqlDataAdapter("select c.movedate,c.movetext,s.code,c.discount as amount" & _
                 " from cmoves c inner join safemoves s on s.serial=c.safemove where s." & _
                 "pos>0 and c.discount<>0 and s.movecode=" & SystemEnums.EnumSafeMoveTypeForReports.Safe_POS_Sales_Entry & " " & _
                 "and s.movedate between @startx and @endx" & _
                 IIf(POS = 0, "", " and s.pos=@pos") & IIf(Safe = 0, "", " and s.safe=@safe") & " order by s.movedate,s.serial", cn)

                    ' @pos and @safe are bound only when their clauses were appended above.
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                        If Safe <> 0 Then .AddWithValue("@safe", Safe)
                        If POS <> 0 Then .AddWithValue("@pos", POS)
                    End With
                    da.Fill(retTable)
                    Return retTable
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ reportsdb.GetPOSCashDifferencesReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the balance (sum of qtyin minus qtyout) per safe whose status is Available. Moves
    ''' are counted up to tillDate_ inclusive when it is enabled, otherwise all moves count. Because
    ''' the join is inner, a safe with no moves gets no row. A non-blank override string replaces
    ''' the normal connection string.
    ''' </summary>
    Public Shared Function GetSafesBalancesReport(ByVal tillDate_ As OptionalInteger, Optional ByVal BranchCode_ As Integer = 0, Optional ByVal DBConnStr_Override_ As String = "", Optional ByVal ShowSafeNameColumn As Boolean = False) As DataTable
        ' IIf evaluates both arms, so GetConStr is called even when an override string is
        ' supplied.
        Using cn As New SqlConnection(IIf(DBConnStr_Override_.Trim.Length = 0, GetConStr, DBConnStr_Override_))
            Try
                Dim retTable As New DataTable("d")
                ' BranchCode_ and UserBranchCode can both apply. For example, BranchCode_ 3 with
                ' UserBranchCode 5 requires branch=3 and branch in (-1,5), which matches no safe.
                ' The name column is added to both the select list and the GROUP BY, as SQL Server
                ' requires for a non-aggregated column.
                Using cmd As New SqlCommand("Select safes.serial,sum(safemoves.qtyin-safemoves.qtyout) as balance" & IIf(ShowSafeNameColumn, ",safes.name", "") & " from safemoves" & _
             " inner join safes on safes.serial=safemoves.safe" & _
             " where safes.status=" & SystemEnums.EnumSafeStatus.Available & IIf(tillDate_.Enabled, " and safemoves.movedate<=" & tillDate_.Value, "") & _
             IIf(BranchCode_ = 0, "", " and safes.branch=" & BranchCode_) & IIf(UserBranchCode = 0, "", " and safes.branch in (-1," & UserBranchCode & ")") & " group by safes.serial" & IIf(ShowSafeNameColumn, ",safes.name", ""), cn)
                    Using da As New SqlDataAdapter(cmd)
                        da.Fill(retTable)
                        Return retTable
                    End Using
                End Using
            Catch ex As Exception
                ' Unlike the other reports, the error is raised through ThrowError rather than
                ' only logged.
                ThrowError(ex.ToString & " :: @Reportsdb.GetSafesBalancesReport")
                Return Nothing
            End Try
        End Using
    End Function
#End Region
End Class
