Imports System.Text
Imports System.Data.SqlClient
Imports MC_Shared.SoftexDAO
Partial Public Class Res_Tables_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' The one cached record shared by LoadItem and the per-column properties. A getter reads from
    ''' it only when its Serial equals the requested one; otherwise it reloads through LoadItem,
    ''' which overwrites it. Setters change it only when it already holds the same Serial. Dispose
    ''' sets it back to Nothing.
    ''' </summary>
    Private DataObj As Res_TableInfo = Nothing
#Region "Constructor"
    ''' <summary>
    ''' Both values go straight to the base constructor and nothing else is set up here, so DataObj
    ''' starts as Nothing and the first property getter always queries the database.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#End Region

#Region "Methods"
    ''' <summary>
    ''' When no row matches, this returns an empty object with Serial 0 and default fields. On an
    ''' exception it returns Nothing. Either result replaces the cached DataObj when
    ''' UpdateInternalObj is set.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As Res_TableInfo
        ' Created before the query so that a Serial with no row still yields this default object;
        ' only the Catch below replaces it with Nothing.
        Dim ItemObj As New Res_TableInfo()
        Using cn As New SqlConnection(ConStr)
            ' Only the column name is built into the text, and it comes from GetColumnName's fixed
            ' strings; the Serial value travels as @Serial. Columns are read by name below, so the
            ' column order that select * returns does not matter.
            Using cmd As New SqlCommand("select * from [Res_Tables] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    cn.Open()
                    Dim rd As SqlDataReader = cmd.ExecuteReader
                    ' Only the first row is read. If Read returns False, ItemObj keeps Serial 0
                    ' and every other default.
                    If rd.Read Then
                        ' Serial is taken from the argument, not the row. NULL columns keep the
                        ' Res_TableInfo defaults: "" for strings and 0 or the minimum date for the
                        ' rest.
                        ItemObj.Serial = Serial
                        ' Each column is tested with IsDBNull before CType because converting
                        ' DBNull to String, Integer or Date throws an InvalidCastException; the
                        ' test keeps one NULL column from failing the whole load.
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Name))) Then ItemObj.Name = CType(rd(GetColumnName(EnumColumns.Name)), String)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Scode))) Then ItemObj.Scode = CType(rd(GetColumnName(EnumColumns.Scode)), Integer)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Status))) Then ItemObj.Status = CType(rd(GetColumnName(EnumColumns.Status)), Integer)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Outlet))) Then ItemObj.Outlet = CType(rd(GetColumnName(EnumColumns.Outlet)), Integer)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Section))) Then ItemObj.Section = CType(rd(GetColumnName(EnumColumns.Section)), Integer)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Pax))) Then ItemObj.Pax = CType(rd(GetColumnName(EnumColumns.Pax)), Integer)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Remarks))) Then ItemObj.Remarks = CType(rd(GetColumnName(EnumColumns.Remarks)), String)
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Mincharge))) Then ItemObj.Mincharge = CType(rd(GetColumnName(EnumColumns.Mincharge)), Integer)
                        ' Servernow is loaded here even though SaveData takes no Servernow
                        ' argument. In this class it is written only by the Servernow property
                        ' setter and by UpdateDataTable when it is listed in Columns.
                        If Not IsDBNull(rd(GetColumnName(EnumColumns.Servernow))) Then ItemObj.Servernow = CType(rd(GetColumnName(EnumColumns.Servernow)), Date)
                    End If
                    rd.Close() : rd = Nothing
                    cn.Close()
                Catch ex As Exception
                    ' The exception is logged and swallowed, so callers learn of the failure only
                    ' from the Nothing result.
                    LogError(ex, " :: Res_Tables.LoadItem")
                    ItemObj = Nothing
                End Try
            End Using
        End Using
        ' Example: LoadItem(42) finding no row caches an object whose Serial is 0, so a later
        ' Name(42) does not match the cache and queries again. After a failure DataObj becomes
        ' Nothing, which also forces the next getter to reload.
        If UpdateInternalObj Then DataObj = ItemObj
        Return ItemObj
    End Function
    ''' <summary>
    ''' Saves a whole record through the AddRes_Table stored procedure. Serial 0 asks for an insert,
    ''' and any other Serial is passed through for the procedure to handle. DBTrans is ByRef but
    ''' never reassigned here, so the caller's transaction variable is left untouched.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Scode As Integer, ByVal Status As Integer, ByVal Outlet As Integer, ByVal Section As Integer, ByVal Pax As Integer, ByVal Remarks As String, ByVal Mincharge As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim cn As SqlConnection = Nothing
        Dim SaveRes As New SaveResult
        Dim UseInputDBTrans As Boolean = False
        ' Without a transaction this method creates and owns its own connection. With one it
        ' borrows DBTrans.Connection, which stays open for the life of the transaction, so this
        ' method never opens it.
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseInputDBTrans = True
        End If
        ' Only the command is in a Using and the connection is not: a borrowed connection must
        ' outlive this call, and an owned one is disposed in the Finally below.
        Using cmd As New SqlCommand("AddRes_Table", cn)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Procedure parameter names are "@" plus GetColumnName's string, for example
                ' "@Mincharge", so they must match the names the procedure declares exactly.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Outlet), Outlet)
                .AddWithValue("@" & GetColumnName(EnumColumns.Section), Section)
                .AddWithValue("@" & GetColumnName(EnumColumns.Pax), Pax)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Mincharge), Mincharge)
                ' This Int output parameter carries the new key back. It is read below only for
                ' inserts.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' With a caller's transaction, this method never opens, closes or disposes the
            ' connection; the caller owns it.
            If UseInputDBTrans = True Then cmd.Transaction = DBTrans

            Try
                If UseInputDBTrans = False Then cn.Open()
                cmd.ExecuteNonQuery()
                ' @newcode is read only when Serial is 0, which the procedure treats as an insert.
                ' An update keeps the Serial that was passed in.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If UseInputDBTrans = False Then cn.Close()
                ' Example: Serial 0 with @newcode returning 57 finishes with 57, while Serial 12
                ' finishes with 12 whatever @newcode holds.
                SaveRes.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                ' Unlike DeleteItem, this method lets no exception escape, even inside a caller's
                ' transaction. The caller must check the returned result to decide whether to roll
                ' back.
                LogError(ex, " ::Res_Tables.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, reported as
                ' SavedBefore. All failures return serial 0.
                If ex.Number = 2601 Then
                    SaveRes.Finish(0, Result.SavedBefore, "")
                Else
                    SaveRes.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Res_Tables.SaveData")
                SaveRes.Finish(0, Result.Error_, "")
            Finally
                ' Runs on success and on failure alike. Disposing an owned connection that never
                ' opened does no harm, and a borrowed one is left to the caller.
                If UseInputDBTrans = False Then cn.Dispose()
            End Try
        End Using
        Return SaveRes
    End Function
    ''' <summary>
    ''' Deletes one row by Serial. Without DBTrans it returns Success or Error_; with DBTrans it
    ''' returns Success or throws. DeleteSomeItems and UpdateDataTable rely on that difference to
    ''' abort their transactions.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteRes_Table
        Dim cn As SqlConnection = Nothing
        ' Error_ is the enum's zero value, so Nothing starts the result as Error_.
        Dim Res As EnumDeleteRes_Table = Nothing
        Dim UseInputDBTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseInputDBTrans = True
        End If
        Using cmd As New SqlCommand("DELETE FROM Res_Tables WHERE Serial=@Serial", cn)
            cmd.CommandType = CommandType.Text
            cmd.Parameters.AddWithValue("@Serial", Serial)
            Try
                If UseInputDBTrans = True Then
                    cmd.Transaction = DBTrans
                Else
                    cn.Open()
                End If
                ' The affected-row count is not checked, so a Serial that has no row still counts
                ' as Success.
                cmd.ExecuteNonQuery()
                If UseInputDBTrans = False Then cn.Close()
                Res = EnumDeleteRes_Table.Success
            Catch ex As Exception
                LogError(ex, " ::Res_Tables.DeleteItem")
                ' A bare exception is thrown inside a caller's transaction so the caller aborts.
                ' The original error survives only in the log.
                If UseInputDBTrans = True Then Throw New Exception
                Res = EnumDeleteRes_Table.Error_
            Finally
                If UseInputDBTrans = False Then cn.Dispose()
            End Try
        End Using
        Return Res
    End Function
    ''' <summary>
    ''' Deletes a list of rows as one unit. With no transaction given it opens its own; with one
    ''' given it enlists every delete in it and leaves commit and rollback to the caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim cn As SqlConnection = Nothing
        Dim UseInputDBTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseInputDBTrans = True
        End If
        Try
            ' Both statements belong to the single-line If. The transaction is only started when
            ' this method opened the connection.
            If UseInputDBTrans = False Then cn.Open() : DBTrans = cn.BeginTransaction
            ' Each DeleteItem call runs under DBTrans, so any failure throws into the catch below
            ' and rolls back every delete. An empty list commits nothing and returns True.
            For Each SerialNo As Integer In Serials
                ' With DBTrans set, DeleteItem either returns Success or throws, so a failed
                ' delete always ends in the Catch below.
                If Not DeleteItem(SerialNo, DBTrans) = EnumDeleteRes_Table.Success Then Throw New Exception
            Next
            If UseInputDBTrans = False Then
                ' DBTrans is ByRef, but this branch runs only when the caller passed Nothing, so
                ' resetting it after the commit hands the caller back the Nothing it gave.
                DBTrans.Commit() : DBTrans = Nothing : cn.Close()
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::Res_Tables.DeleteSomeItems")
            Res = False
            ' With a caller's transaction, the rethrow happens before the rollback line, leaving
            ' the rollback to the caller.
            If UseInputDBTrans = True Then Throw New Exception
            ' If cn.Open itself failed, BeginTransaction never ran and DBTrans is still Nothing,
            ' so the rollback is skipped.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            cn.Dispose()
        End Try
        Return Res
    End Function
    ''' <summary>
    ''' With Nothing or an empty filter list, the query is only Serial&lt;&gt;0, so every table
    ''' record is deleted.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        ' Only the Serial column is fetched. The filters decide which rows match, and their keys
        ' are all the delete needs.
        Dim PrimaryColumnsList As New List(Of EnumColumns)
        PrimaryColumnsList.Add(EnumColumns.Serial)
        'Get Primary Columns
        Dim Serials As New List(Of Integer)
        ' The transaction is passed on so the selection sees uncommitted changes made earlier in
        ' the same transaction.
        Dim Ds As DataSet = GetDataTable(PrimaryColumnsList, Filters, , , , , , DBTrans)
        ' A DataSet with no tables means GetDataTable failed outside a transaction, because it
        ' logs and swallows the error there. Inside a transaction it would have thrown rather than
        ' returned.
        If Ds.Tables.Count = 0 Then Return False
        For Each row As DataRow In Ds.Tables(0).Rows
            ' All keys are collected before any delete starts, so the DataSet is fully read before
            ' any row is removed.
            Serials.Add(CType(row(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        ' This call resolves to the List(Of Integer) overload, which runs the deletes as one unit.
        ' A selection that matched no rows passes an empty list and returns True.
        If DeleteSomeItems(Serials, DBTrans) Then Res = True
        Return Res
    End Function
    ''' <summary>
    ''' Builds one SQL text from the column, filter, sort, group and paging options and returns the
    ''' tables it produces: one table without paging, two with paging. Filter values that Getfilters
    ''' turns into parameters are attached to the command.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
    Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        ' Only element 0 of each array is used. The builder holds the statement and the list holds
        ' the parameters that Getfilters adds.
        Dim SqlQuery(0) As StringBuilder
        Dim Plist(0) As List(Of SqlParameter)
        SqlQuery(0) = New System.Text.StringBuilder : Plist(0) = New List(Of SqlParameter)
        ' Paging needs both a RowNumber object and Enable set to True; a disabled RangeInfo gives
        ' the plain select.
        Dim UsePaging As Boolean = False : If Not IsNothing(RowNumber) AndAlso RowNumber.Enable = True Then UsePaging = True
        With SqlQuery(0)
            'Select Clause
            If UsePaging = True Then
                ' With paging, the columns go inside a CTE named tbl so the outer query can filter
                ' on the computed RowNumber. A window function's result cannot be referenced in
                ' the WHERE of the same select that computes it.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' A ResultsCount of 0 or less means no TOP, so all matches are returned. For
                ' example, 5 produces "select  top 5 " before the column list.
                If ResultsCount > 0 Then .Append(" top " & ResultsCount & " ")
            End If
            ' Cols must hold at least one column: the comma removal below and the Cols(0) fallback
            ' in the paging branch both assume a column was appended.
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If UsePaging = True Then
                .Append("Row_number() over ( order by ")
                'If There are No Sort Columns
                Dim HasSortOrDistinct As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", and Substring
                        ' drops those ten characters so only the column list lands inside over().
                        ' Example: Name descending gives "Row_number() over ( order by [Name]
                        ' desc) as 'RowNumber'". With RandomResults the ",newid()" tail is kept as
                        ' well.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        ' An empty list is treated the same as Nothing. In either case
                        ' RandomResults has no effect on the paged order, because newid() only
                        ' ever arrives through GetSortQuery above.
                        HasSortOrDistinct = False
                    End If
                Else
                    HasSortOrDistinct = False
                End If
                ' Without sort columns, Row_number falls back to ordering by serial. "Serial" is
                ' always among the enum names, so the Cols(0) fallback is reached only when a group
                ' by leaves serial out.
                If HasSortOrDistinct = False Then
                    Dim ColList() As String = [Enum].GetNames(GetType(EnumColumns))
                    For iCol As Integer = 0 To ColList.Length - 1
                        ' A grouped query may order only by grouped columns, so serial is chosen
                        ' only when there is no GroupBy or GroupBy includes Serial.
                        If ColList(iCol).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasSortOrDistinct = True : Exit For
                        End If
                    Next
                    ' Example: GroupBy {Outlet} with Cols {Outlet} and no sort columns numbers the
                    ' rows by Outlet.
                    If HasSortOrDistinct = False Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' The trailing comma after the last column is removed only when not paging. When
                ' paging, it separates the columns from the Row_number expression.
                .Remove(.Length - 1, 1)
            End If
            'From Clause
            .Append(" From [Res_Tables] where " & GetColumnName(EnumColumns.Serial) & "<>0 ")
            'Where Clause
            .Append(Getfilters(Filters, Plist(0)))
            'Group By Clause
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' Group by follows the filters. Every selected column then has to appear in
                ' GroupBy, because this builder adds no aggregates.
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            '===================================================================================================
            'Adding Paging String
            If UsePaging = False Then
                ' Sorting is appended only without paging. With paging, the order is carried
                ' inside Row_number.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Closes the CTE. Everything up to this point is shared by the page query and the
                ' count query.
                .Append(")select ")
                ' This snapshot captures everything from "with tbl as (" through ")select ". It is
                ' replayed after the semicolon so the second statement can count the same CTE. The
                ' count ignores both the RowNumber range and ResultsCount.
                Dim str As String = .ToString
                ' Here TOP limits the page after the RowNumber range is applied, not the inner
                ' query.
                If ResultsCount > 0 Then .Append(" top " & ResultsCount)
                .Append(" * from tbl")
                ' Example: FromValue 21 and ToValue 40 return rows 21 through 40 in RowNumber
                ' order, the second page of 20. Both bounds are written into the text as they are.
                If RowNumber.Enable = True Then .Append(" where RowNumber between " & RowNumber.FromValue & " and " & RowNumber.ToValue)
                .Append(" order by RowNumber")
                ' The batch returns two tables: d0 holds the requested page and d1 holds a single
                ' RowsCount. For example, range 1 to 20 over 57 matching rows gives at most 20
                ' rows plus 57.
                .Append(";" & str & " count(*) as RowsCount from tbl")
            End If
        End With
        '==================================================================================================
        Dim ds As New DataSet("D")
        Dim UseInputDBTrans As Boolean = False
        Dim cn As SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseInputDBTrans = True
        End If
        Using cmd As New SqlCommand(SqlQuery(0).ToString, cn)
            SqlQuery(0) = Nothing
            If Plist(0).Count > 0 Then
                For Each par As SqlParameter In Plist(0)
                    ' The parameters that Getfilters built are moved onto the command, and their
                    ' names already match the @ placeholders in the text.
                    cmd.Parameters.Add(par)
                Next
                Plist(0).Clear()
            End If
            Plist(0) = Nothing
            ' A command on a connection that has a pending local transaction must have its
            ' Transaction set, or SqlClient refuses to execute it.
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New SqlDataAdapter(cmd)
                Try
                    ' Fill opens a closed connection and closes it again afterwards, which is why
                    ' an owned connection is never opened here. A borrowed connection that is
                    ' already open is left open.
                    da.Fill(ds)
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ' Tables are renamed by position: d0 for the data and, when paging, d1 for
                        ' the count.
                        ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Res_Tables.GetDataTable")
                    ' Inside a caller's transaction, the error is rethrown so the caller can roll
                    ' back. Otherwise the DataSet comes back with no tables, and callers that read
                    ' Tables(0) will throw.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return ds
    End Function
    ''' <summary>
    ''' Added rows are inserted and Modified rows are updated by PrimaryColumn. Deleted rows go
    ''' through DeleteItem. Unchanged and Detached rows are skipped. All of this runs in one
    ''' transaction, and row states are left as they are.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim cn As SqlConnection = Nothing
        ' The insert and update statements are built once from Columns and reused for every row.
        ' Example: Columns {Name, Pax} with PrimaryColumn Serial give "Insert Into Res_Tables
        ' ([Name],[Pax]) values (@Name,@Pax); set @newcode=@@identity" and "Update Res_Tables set
        ' Name=@Name,Pax=@Pax where Serial=@Serial".
        Dim Addedsqlquery As New StringBuilder("Insert Into Res_Tables (")
        Dim AddedParamsNames As New StringBuilder
        Dim Updatedsqlquery As New StringBuilder("Update Res_Tables set ")
        Dim res As Boolean
        For Each col As EnumColumns In Columns
            Addedsqlquery.Append("[" & GetColumnName(col) & "]").Append(",")
            ' The comma goes before every name except the first, so the value list needs no
            ' trimming, unlike the two column lists.
            If AddedParamsNames.Length <> 0 Then AddedParamsNames.Append(",")
            AddedParamsNames.Append("@" & GetColumnName(col))
            Updatedsqlquery.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        Addedsqlquery.Remove(Addedsqlquery.Length - 1, 1)
        ' @@identity is returned through @newcode so new rows learn their key.
        Addedsqlquery.Append(") values (").Append(AddedParamsNames.ToString).Append("); set @newcode=@@identity")
        AddedParamsNames = Nothing
        Updatedsqlquery.Remove(Updatedsqlquery.Length - 1, 1)
        ' The key parameter is bound only for updates; inserts never bind it.
        Updatedsqlquery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim UseInputDBTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseInputDBTrans = True
        End If
        Using cmd As New SqlCommand("", cn)
            Try
                ' Both statements belong to the single-line If. The transaction exists here only
                ' when no transaction was supplied.
                If UseInputDBTrans = False Then cn.Open() : DBTrans = cn.BeginTransaction
                ' Set once, so every statement this command runs in the loop shares the same
                ' transaction.
                cmd.Transaction = DBTrans

                ' Deleted rows stay in Rows until AcceptChanges is called, which is why the loop
                ' can still reach them.
                For Each drow As DataRow In Tablex.Rows
                    Select Case drow.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If drow.RowState = DataRowState.Added Then
                                cmd.CommandText = Addedsqlquery.ToString
                            Else
                                cmd.CommandText = Updatedsqlquery.ToString
                            End If
                            With cmd.Parameters
                                ' The command is reused for every row, so the previous row's
                                ' parameters must be cleared first.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    ' Values are read by column name, so Tablex must have a column
                                    ' for every entry in Columns, named as GetColumnName returns
                                    ' it. A missing column throws into the Catch below.
                                    .AddWithValue("@" & GetColumnName(col), drow(GetColumnName(col)))
                                Next
                                ' This parses as (RowState = Added) = True, the same test as the
                                ' one used to choose the command text.
                                If drow.RowState = DataRowState.Added = True Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), drow(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            ' The new identity is always written to the Serial column, whatever
                            ' PrimaryColumn is.
                            If drow.RowState = DataRowState.Added Then drow(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so the key comes from
                            ' the Original version. DeleteItem runs under DBTrans, so a failure
                            ' throws into the catch below.
                            DeleteItem(drow(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If UseInputDBTrans = False Then
                    DBTrans.Commit() : DBTrans = Nothing : cn.Close()
                End If
                res = True
            Catch ex As Exception
                LogError(ex, " ::Res_Tables.UpdateDataTable")
                res = False
                ' Inside a caller's transaction the error is rethrown and the rollback is left to
                ' the caller. Otherwise this method's own transaction is rolled back and False is
                ' returned.
                If UseInputDBTrans = True Then Throw New Exception
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                cn.Dispose()
            End Try
        End Using
        Return res
    End Function

    ''' <summary>
    ''' Only the columns listed in Cols are copied; other fields keep their defaults. A failure
    ''' returns Nothing, while no matching rows returns an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Res_TableInfo)
        Dim ListObjToRet As New List(Of Res_TableInfo)
        Try
            ' If GetDataTable fails it returns a DataSet with no tables; Tables(0) then throws,
            ' and the Catch below turns that into Nothing. With paging only d0 is read, so d1's
            ' RowsCount and the RowNumber column are ignored. No transaction and no RandomResults
            ' are passed.
            For Each row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ItemObj As New Res_TableInfo
                ' The mapping follows Cols rather than the row's columns. Any column not listed,
                ' including NoColumnName, which has no case, leaves its field at the default.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Serial = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Name
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Name = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Scode
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Scode = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Status
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Status = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Outlet
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Outlet = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Section
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Section = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Pax
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Pax = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Remarks
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Remarks = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Mincharge
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Mincharge = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Servernow
                            If Not IsDBNull(row(GetColumnName(col))) Then ItemObj.Servernow = CType(row(GetColumnName(col)), Date)
                    End Select
                Next
                ListObjToRet.Add(ItemObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Res_Tables.GetListDataObj")
            ListObjToRet = Nothing
        End Try
        Return ListObjToRet
    End Function
    '====================================================================================================
    Public Class Res_TableInfo
        Public Serial As Integer
        ''' <summary>
        ''' Name and Remarks start as "" so an object built without data never has Nothing strings.
        ''' The numeric fields start at 0.
        ''' </summary>
        Public Name As String = ""
        Public Scode As Integer
        Public Status As Integer
        Public Outlet As Integer
        Public Section As Integer
        Public Pax As Integer
        Public Remarks As String = ""
        Public Mincharge As Integer
        ''' <summary>
        ''' Left at Date's default value when not loaded.
        ''' </summary>
        Public Servernow As Date
    End Class
    Public Class Criteria
        ''' <summary>
        ''' The column the filter tests. NoColumnName makes Getfilters write no column name.
        ''' </summary>
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' The KeyValue type must match DataType: a String for Txt, a List(Of Integer) for
        ''' ListOfInteger, an Integer for Int, and a RangeInfo for RangeValues.
        ''' </summary>
        Public KeyValue As Object = New Object
        ''' <summary>
        ''' Its SQL text comes from GetOperation. Contains is written before the column instead of
        ''' after it, and NO_Operation writes nothing.
        ''' </summary>
        Public Operation As EnumOperation
        ''' <summary>
        ''' Written before the condition. Filters follow the fixed "Serial&lt;&gt;0", so the first
        ''' one normally needs And_; OR_ there would give "Serial&lt;&gt;0 or ...", which widens the
        ''' result instead of narrowing it.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or
        ''' <summary>
        ''' OpenBracket adds "(" after the And/Or, and CloseBracket adds ")" after the value.
        ''' </summary>
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' Used only by Contains filters on Txt data, where it tells GetSearchQuery how to join the
        ''' words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The defaults make a plain condition: joined with And, without brackets, and with the
        ''' words of a Contains search joined by And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, _
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType : Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class
    ''' <summary>
    ''' One entry of an ORDER BY list, read by GetSortQuery. IsDesc False sorts ascending.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col : IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Fills a new object from the arguments and nothing more; it touches neither the database nor
    ''' DataObj.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Name As String, ByVal Scode As Integer, ByVal Status As Integer, ByVal Outlet As Integer, ByVal Section As Integer, ByVal Pax As Integer, ByVal Remarks As String, ByVal Mincharge As Integer, ByVal Servernow As System.DateTime) As Res_TableInfo
        Dim Obj As New Res_TableInfo
        With Obj
            .Serial = Serial
            .Name = Name
            .Scode = Scode
            .Status = Status
            .Outlet = Outlet
            .Section = Section
            .Pax = Pax
            .Remarks = Remarks
            .Mincharge = Mincharge
            .Servernow = Servernow
        End With
        Return Obj
    End Function
    ''' <summary>
    ''' This is the class's default property, so obj(serial) reads or writes Name.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' When DataObj holds this Serial, the getter returns the cached value. Otherwise
            ' LoadItem runs.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                ' A cache miss goes through LoadItem with its default UpdateInternalObj True, so
                ' this read replaces DataObj. The getter does not use DBTrans, so the read runs on
                ' a new connection outside any caller transaction.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(ByVal value As String)

            ' With UpdateDB False no SQL runs, and the change reaches only the cache below.
            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                ' Example: setting Name for Serial 42 runs "Update Res_Tables set [Name]=@Name
                ' where Serial=42".
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Name)
                ' Serial is an Integer and is written into the SQL text directly. Only the new
                ' value travels as a parameter.
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        ' The affected-row count is not checked, so a Serial with no row updates
                        ' nothing and raises no error.
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction a new exception carrying the original is
                        ' rethrown. Otherwise the error is logged and rethrown.
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Name")
                        ' A bare Throw rethrows the original exception with its stack trace
                        ' intact.
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            ' A failed database write throws above, so the cache is updated only after a successful
            ' one or when UpdateDB is False. If no object was cached for this Serial, the cache is
            ' left as it is and the next getter loads the row.
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If

        End Set
    End Property
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Scode)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Scode")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' With UpdateDB False and UpdateInternalObj True, the value changes only in DataObj, and only
    ''' when DataObj already holds that Serial; otherwise the call changes nothing at all.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Status)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Status")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' A setter error outside a transaction is logged and rethrown. Inside one it is wrapped in a
    ''' new exception and not logged here.
    ''' </summary>
    Public Property Outlet(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Outlet
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Outlet
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Outlet)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Outlet")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Outlet = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' The getter ignores UpdateDB and DBTrans; those arguments matter only to the setter.
    ''' </summary>
    Public Property Section(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Section
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Section
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Section)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Section")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Section = value
            End If

        End Set
    End Property
    Public Property Pax(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Pax
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Pax
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Pax)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Pax")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Pax = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' The getter returns "" rather than Nothing when the column is NULL, because LoadItem leaves
    ''' the field at its "" default.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal value As String)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Remarks)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Remarks")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' When DataObj holds another Serial, a get reloads and replaces it, so reading alternate
    ''' serials queries the database on every read.
    ''' </summary>
    Public Property Mincharge(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Mincharge
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Mincharge
            End If
        End Get
        Set(ByVal value As Integer)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Mincharge)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Mincharge")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Mincharge = value
            End If

        End Set
    End Property
    ''' <summary>
    ''' Among the per-column properties this setter is the one that writes Servernow, and SaveData
    ''' never sends that column.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As System.DateTime
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As System.DateTime)

            If UpdateDB = True Then
                Dim cn As SqlConnection = Nothing
                Dim sb As New StringBuilder("Update Res_Tables set ")
                Dim Col As String = GetColumnName(EnumColumns.Servernow)
                sb.Append("[" & Col & "]=@" & Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim UseInputDBTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseInputDBTrans = True
                End If
                Using cmd As New SqlCommand(sb.ToString, cn)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseInputDBTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If UseInputDBTrans = False Then cn.Close()
                    Catch ex As Exception
                        If UseInputDBTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Res_Tables.Servernow")
                        Throw
                    Finally
                        If UseInputDBTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If

        End Set
    End Property
    '=========================================================================================================
    Public Enum EnumColumns
        ''' <summary>
        ''' The values are explicit and run without gaps from 0. The paging fallback in GetDataTable
        ''' searches these member names for "serial".
        ''' </summary>
        Serial = 0
        Name = 1
        Scode = 2
        Status = 3
        Outlet = 4
        Section = 5
        Pax = 6
        Remarks = 7
        Mincharge = 8
        Servernow = 9
        ''' <summary>
        ''' Not a real column. GetColumnName maps it to "", and Getfilters writes no column for it.
        ''' </summary>
        NoColumnName = 10
    End Enum
    ''' <summary>
    ''' Maps each column to its SQL name. The same string also forms parameter names ("@" plus the
    ''' name) and the DataRow column names read elsewhere, so changing a string here changes all
    ''' three.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Outlet
                Return "Outlet"
            Case EnumColumns.Section
                Return "Section"
            Case EnumColumns.Pax
                Return "Pax"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Mincharge
                Return "Mincharge"
            Case EnumColumns.Servernow
                Return "Servernow"
            ' An empty name lets a filter carry an operation and value without a column.
            Case EnumColumns.NoColumnName
                Return ""
        End Select
        ' Reached only for values outside the enum; for example, CType(20, EnumColumns) gives
        ' "20".
        Return Col.ToString
    End Function
    ''' <summary>
    ''' Builds an ORDER BY clause, or "" when there are no sort columns and no random order.
    ''' GetDataTable either appends it as it is or strips its " order by " prefix for use in
    ''' Row_number.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    ' For example, Name descending gives " order by [Name] desc".
                    .Append("[" & GetColumnName(Col.Column) & "]" & IIf(Col.IsDesc = True, " desc", "")).Append(",")
                Next
                ' Removes the trailing comma. Example: {Name desc, Pax} gives " order by [Name]
                ' desc,[Pax]".
                .Remove(.Length - 1, 1)
            End If
            ' With sort columns present, newid() is only a tie-breaker after them; without sort
            ' columns, the whole order is random.
            If RandomResults = True Then
                ' The length is non-zero only when sort columns were written above, which decides
                ' the form used. Example: {Pax} with RandomResults gives " order by
                ' [Pax],newid()".
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Turns the filters into WHERE text that GetDataTable appends after "Serial&lt;&gt;0", adding
    ''' parameters to PList along the way; Nothing or an empty list returns "". Each filter writes,
    ''' in order: its And/Or, an open bracket, the operation for Contains, the column, the operation
    ''' or a comma, the value, and then the closing parentheses.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As New StringBuilder
        If Not IsNothing(Filters) Then
            With sb
                ' Reset for every filter; only a RangeValues filter can turn it False.
                Dim IsValidItem As Boolean = True
                For Each fil As Criteria In Filters
                    'Preparing IsValidItem
                    IsValidItem = True
                    ' A RangeValues filter whose RangeInfo is disabled is skipped entirely,
                    ' including its And/Or and its brackets. The remaining open and close brackets
                    ' must still balance.
                    If fil.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(fil.KeyValue) Then IsValidItem = CType(fil.KeyValue, RangeInfo).Enable
                    '=================================================================================================
                    If IsValidItem = True Then
                        Select Case fil.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_ : 'NOTHING
                        End Select
                        Select Case fil.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case fil.Operation
                            ' Example: a Contains filter on Name with PList empty writes " and
                            ' <op>(Name, @Name0)", where <op> is GetOperation's text.
                            Case EnumOperation.Contains : .Append(GetOperation(fil.Operation)).Append("(")
                        End Select
                        Select Case fil.ColName
                            ' NoColumnName emits no column, so the operation and value stand on
                            ' their own.
                            Case EnumColumns.NoColumnName
                            Case Else : .Append(GetColumnName(fil.ColName))
                        End Select
                        Select Case fil.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else : .Append(GetOperation(fil.Operation))
                        End Select
                        Select Case fil.DataType
                            Case EnumDataType.Txt
                                Select Case fil.Operation
                                    ' Text parameters are named after their column and numbered by
                                    ' their place in PList, so a column can carry several Txt
                                    ' filters per query.
                                    Case EnumOperation.Contains : PList.Add(New SqlParameter("@" & GetColumnName(fil.ColName) & PList.Count, GetSearchQuery(fil.KeyValue.ToString, fil.ContainsType)))
                                    Case Else : PList.Add(New SqlParameter("@" & GetColumnName(fil.ColName) & PList.Count, fil.KeyValue.ToString))
                                End Select
                                ' The placeholder uses PList.Count - 1 because the parameter was
                                ' just added. Example: with two parameters already in PList, a Txt
                                ' filter on Name adds @Name2 and writes "@Name2".
                                .Append("@").Append(GetColumnName(fil.ColName)).Append(PList.Count - 1)
                            ' List and integer values are written into the SQL text rather than
                            ' passed as parameters. A range becomes two parameters joined by " And ".
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(CType(fil.KeyValue, List(Of Integer))))
                            ' Example: an Int filter on Outlet with value 3 writes the digit 3
                            ' straight after the operation text.
                            Case EnumDataType.Int : .Append(CType(fil.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If IsValidItem = True Then
                                    With CType(fil.KeyValue, RangeInfo)
                                        ' Example: a Pax range from 2 to 6 with PList empty adds
                                        ' @Pax0 = 2 and @Pax1 = 6 and writes "@Pax0 And @Pax1"
                                        ' after the operation text.
                                        PList.Add(New SqlParameter("@" & GetColumnName(fil.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(fil.ColName) & PList.Count, .ToValue))
                                        sb.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            ' No_DATA writes no value, so the condition ends with the column and
                            ' the operation.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type passes KeyValue as it is, and SqlParameter
                                ' infers the SQL type from the object's runtime type.
                                PList.Add(New SqlParameter("@" & GetColumnName(fil.ColName) & PList.Count, fil.KeyValue))
                                .Append("@").Append(GetColumnName(fil.ColName)).Append(PList.Count - 1)
                        End Select
                        Select Case fil.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case fil.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return sb.ToString
    End Function
    ''' <summary>
    ''' The text is split on spaces, dropping empty words, and words are joined with And or Or.
    ''' Words inside double quotes are joined with " near ". For example, red "big table" with And
    ''' becomes red And "big near table".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New Text.StringBuilder
        ' Splitting on spaces with RemoveEmptyEntries means runs of spaces never produce empty
        ' words, and empty input gives "".
        Dim SplittedValue() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim InsideQoutes = False
        With sb
            Do While i < SplittedValue.Length
                If i <> 0 Then
                    If InsideQoutes = True Then
                        ' A token that is only a quote mark gets no " near " on either side. With
                        ' Empty_, words are joined with nothing between them.
                        If SplittedValue(i - 1) <> """" And SplittedValue(i) <> """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                            Case Else
                        End Select
                    End If
                End If
                ' An odd number of quote characters in a word flips the inside-quotes state.
                ' Example: "big (one quote) opens, and table" (one quote) closes; a word with two
                ' quotes leaves the state as it was.
                If (SplittedValue(i).Length - SplittedValue(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InsideQoutes = True Then InsideQoutes = False Else InsideQoutes = True
                End If
                ' Words are appended unchanged, quotes included, so the quoting carries into the
                ' search text.
                sb.Append(SplittedValue(i))
                i += 1
            Loop
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns s with its noise words removed. The result never has leading, trailing or repeated
    ''' spaces.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim ListOfIgnoredWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|" & _
            "come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|" & _
            "my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|" & _
            "through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Listed words, single letters and digits are removed as whole words, ignoring case, and
        ' the whitespace is then collapsed. For example, "The big table" becomes "big table".
        Dim noise_free_text As String = Text.RegularExpressions.Regex.Replace(s, ListOfIgnoredWords, " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Each match of the first pattern, together with an optional space on each side, was
        ' replaced by one space, which can leave runs of spaces. This pass turns each run into a
        ' single space, and Trim then removes the ends.
        noise_free_text = Text.RegularExpressions.Regex.Replace(noise_free_text, "\s+", " ")
        Return noise_free_text.Trim
    End Function
    Public Enum EnumDeleteRes_Table
        [Error_]
        Success
    End Enum
#End Region
#Region "IDisposable Support"
    ''' <summary>
    ''' Makes a second Dispose call leave DataObj alone.
    ''' </summary>
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Only the cached DataObj is released; every method opens and disposes its own connection.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Only the cache is cleared, and no other member checks disposedValue, so calls made after
    ''' Dispose still work and simply reload.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
