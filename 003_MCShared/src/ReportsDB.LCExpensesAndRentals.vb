' Report queries that return DataTables built from filter arguments. One method passes a column
' list and criteria to IMExpMoves_DAO; the others build SQL text in a StringBuilder, adding an "
' and" clause for each filter only when it is set (nonzero or not the show-all value), then fill a
' table through a SqlDataAdapter. Each method uses its own connection from
' SharedFunctions.GetConStr, catches every exception and logs it with a tag naming the method. On
' failure, callers get Nothing, 0 or a table named "err", depending on the method.
Option Strict On

Partial Public Class ReportsDB

    ''' <summary>
    ''' Reads expense moves for one _LC through the DAO, selecting the nine columns listed below and
    ''' filtering on the criteria list.
    ''' </summary>
    Public Shared Function GetLC_DetailedExpensesReport(ByVal _LC As Integer, _
                                                     ByVal _ExpCategory As IMExpMoves_DAO.EnumIMExpMoves_Category, _
                                                     ByVal _IMEtype As Integer) As DataTable
        Try
            Using DA As New IMExpMoves_DAO(SharedFunctions.GetConStr, StartupRoutines.DB.GetDBName)


                Dim selectcolumns As New List(Of IMExpMoves_DAO.EnumColumns)
                Dim allcrit As New List(Of IMExpMoves_DAO.Criteria)
                With selectcolumns
                    .Add(IMExpMoves_DAO.EnumColumns.Amount)
                    .Add(IMExpMoves_DAO.EnumColumns.Coin)
                    .Add(IMExpMoves_DAO.EnumColumns.Coinrate)
                    .Add(IMExpMoves_DAO.EnumColumns.Imetype)
                    .Add(IMExpMoves_DAO.EnumColumns.Movedate)
                    .Add(IMExpMoves_DAO.EnumColumns.Movetext)
                    .Add(IMExpMoves_DAO.EnumColumns.Scode)
                    .Add(IMExpMoves_DAO.EnumColumns.Servernow)
                    .Add(IMExpMoves_DAO.EnumColumns.IMExpClassType)
                End With
                With allcrit
                    ' The _LC criterion is always added, so every result is limited to that single
                    ' _LC.
                    .Add(New IMExpMoves_DAO.Criteria(IMExpMoves_DAO.EnumColumns.Lc, SoftexDAO.EnumDataType.Int, _LC, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    ' Show_All_NoFilter turns off the category filter, and any other value limits
                    ' IMExpClassType to that category.
                    If _ExpCategory <> IMExpMoves_DAO.EnumIMExpMoves_Category.Show_All_NoFilter Then .Add(New IMExpMoves_DAO.Criteria(IMExpMoves_DAO.EnumColumns.IMExpClassType, SoftexDAO.EnumDataType.Int, _ExpCategory, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                    ' When _IMEtype is 0, no type filter is added and moves of every type are
                    ' returned.
                    If _IMEtype <> 0 Then .Add(New IMExpMoves_DAO.Criteria(IMExpMoves_DAO.EnumColumns.Imetype, SoftexDAO.EnumDataType.Int, _IMEtype, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                End With

                Dim t As New DataTable("d")
                ' The empty table created above is replaced by the first table of the DataSet that
                ' GetDataTable returns.
                t = DA.GetDataTable(selectcolumns, allcrit, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                Return t

            End Using
        Catch ex As Exception
            Dim er As String = ex.ToString & " :: @ReportsDB.GetLC_DetailedExpensesReport"
            SoftexEngine.Softex_Library_Variables_and_Routines.LogError(er)
            ' On failure the error is logged and Nothing is returned, so callers must check for
            ' Nothing before they use the table.
            Return Nothing
        End Try
    End Function
    ''' <summary>
    ''' Sums contract amounts per side for one side type and one coin, which are always filtered;
    ''' every other filter is optional.
    ''' </summary>
    Public Shared Function GetRentalContractsSummaryReport(ByVal _SideType_Obligatory As SystemEnums.EnumEntityType, _
                                                           ByVal _Coin_Obligatory As Integer, _
                                                           ByVal _FromDateFilter As DataStructures.ObjRangeFilter, _
                                                           ByVal _ToDateFilter As DataStructures.ObjRangeFilter, _
                                                           ByVal _ClientCode As Integer, _
                                                           ByVal _SideCode As Integer, _
                                                           ByVal _StatusFilter As Shared_RentalContractsCode.EnumRentalContractStatus, _
                                                           ByVal _FromWorker As Integer, _
                                                           ByVal _ToWorker As Integer) As DataTable
        Using cn As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try

                Dim s As New Text.StringBuilder("select sidecode,sidetype,sum(amount) as amount from rentalcontracts where sidetype=")
                s.Append(CInt(_SideType_Obligatory))
                s.Append(" and coin=").Append(_Coin_Obligatory)
                With s
                    ' Each enabled range adds a BETWEEN, which in SQL includes both ends; for
                    ' example, FromValue 10 and ToValue 20 give " and fromdate between 10 and 20".
                    If _FromDateFilter.Enabled Then .Append(" and fromdate between ").Append(_FromDateFilter.FromValue).Append(" and ").Append(_FromDateFilter.ToValue)
                    If _ToDateFilter.Enabled Then .Append(" and todate between ").Append(_ToDateFilter.FromValue).Append(" and ").Append(_ToDateFilter.ToValue)
                    If _ClientCode <> 0 Then .Append(" and client=").Append(_ClientCode)
                    If _SideCode <> 0 Then .Append(" and sidecode=").Append(_SideCode)
                    If _FromWorker <> 0 Then .Append(" and fromworker=").Append(_FromWorker)
                    If _ToWorker <> 0 Then .Append(" and toworker=").Append(_ToWorker)
                    ' _ShowAll skips the status filter; any other status is compared by its
                    ' integer value.
                    If _StatusFilter <> Shared_RentalContractsCode.EnumRentalContractStatus._ShowAll Then .Append(" and contractstatus=").Append(CInt(_StatusFilter))
                    ' Grouping returns one row per side; for example, sidetype 2, coin 1 and
                    ' client 5 give "... where sidetype=2 and coin=1 and client=5 group by
                    ' sidetype,sidecode".
                    .Append(" group by sidetype,sidecode")
                End With
                Using DA As New SqlClient.SqlDataAdapter(s.ToString, cn)
                    Dim tbl As New DataTable("d")
                    ' Fill opens and closes the connection itself, which is why there is no
                    ' cn.Open here.
                    DA.Fill(tbl)
                    Return tbl
                End Using
            Catch ex As Exception
                Dim er As String = ex.ToString & " :: @ReportsDB.GetRentalContractsSummaryReport"
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(er)
                Return Nothing
            End Try
        End Using

    End Function
    ''' <summary>
    ''' Evaluates dbo.flatminute on the server's getdate(), so the result follows the database
    ''' server's clock rather than the local one.
    ''' </summary>
    Public Shared Function GetServerDateTime_FlatMinute() As Integer
        Using cn As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                Using Cm As New SqlClient.SqlCommand("select dbo.flatminute(getdate())", cn)
                    cn.Open()
                    Dim FlatMinute As Integer = CInt(Cm.ExecuteScalar)
                    cn.Close()
                    Return FlatMinute
                End Using
            Catch ex As Exception
                Dim er As String = ex.ToString & " :: @MC_Shared.GetServerDateTime_FlatMinute"
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(er)
                ' In an Integer function, Nothing becomes 0, so callers receive 0 when the call
                ' fails.
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the expense lines linked to any mix of the four keys; a key of 0 adds no filter for
    ''' that key.
    ''' </summary>
    Public Shared Function GetRelatedExpensesDetailsDataTable(ByVal Safemove As Integer, ByVal Guard As Integer, ByVal Expmove As Integer, ByVal Adjustment As Integer) As DataTable
        Dim dt As New DataTable("d")
        Using cn As New SqlClient.SqlConnection(SharedFunctions.GetConStr)
            Try
                ' "serial<>0" gives the query a fixed WHERE, so each optional filter can begin
                ' with " and"; when all four keys are 0, every row with a nonzero serial is
                ' returned.
                Dim s As New Text.StringBuilder("select etype,amount,movetext,cc,activity from expenses where serial<>0")
                With s
                    If Safemove <> 0 Then .Append(" and safemove=").Append(Safemove)
                    If Guard <> 0 Then .Append(" and guard=").Append(Guard)
                    If Expmove <> 0 Then .Append(" and expmove=").Append(Expmove)
                    If Adjustment <> 0 Then .Append(" and adjustment=").Append(Adjustment)
                End With
                Using DA As New SqlClient.SqlDataAdapter(s.ToString, cn)
                    DA.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                Dim er As String = ex.ToString & " ::: MCShared.ReportsDB.GetRelatedExpensesDetailsDataTable"
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(er)
                ' On failure the table is returned rather than Nothing, renamed "err", so callers
                ' detect the error from TableName.
                dt.TableName = "err"
                Return dt
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Factors by which the routes report groups its figures.
    ''' </summary>
    Public Enum EnumRoutesReportFactors
        Routes ' or Bays on Display Bays Charges Report
        Clients
        Vehicles
        Drivers
        SalesMen
        SuperVisors
    End Enum
End Class
