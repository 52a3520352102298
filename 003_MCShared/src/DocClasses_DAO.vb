' Reads and writes the DocClasses table (serial, name and doctype) with SqlClient commands whose
' column names all come from GetColumnName. GetDataTable is the shared query builder: GetFilters
' turns Criteria into a parameterised condition tail, GetSortQuery adds ordering, and paging wraps
' the select in a common table expression plus a row count. Writers take an optional ByRef
' transaction. Given one, they run on its connection, and all of them except SaveData throw on
' failure so the caller can roll back. Without one, they open their own connection, and the batch
' methods also open their own transaction. DataObj caches one item for the Name and Doctype
' properties, and _TableCache holds the whole table for GetDocClasses.
Imports System.Text, System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Class DocClasses_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Plain holder for one row. Name starts as "" so a missing or null name reads as empty text,
    ''' and Serial stays 0 unless a row was found or the caller sets it.
    ''' </summary>
    Public Class DocClasseInfo
        Public Serial As Integer
        Public Name As String = ""
        Public Doctype As Integer
    End Class

    ''' <summary>
    ''' Single-item cache replaced by LoadItem when UpdateInternalObj is True. It can hold Nothing
    ''' after a failed load, or an item with Serial 0 after a load that found no row. The property
    ''' getters trust it only when its Serial matches the one asked for.
    ''' </summary>
    Private DataObj As DocClasseInfo = Nothing
    Public Sub New(_ConStr As String, _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Returns a new DocClasseInfo for the given serial. If no row matches, the result has Serial 0
    ''' and an empty Name. If the query throws, the error is logged and Nothing is returned. With
    ''' UpdateInternalObj, DataObj is replaced by whichever of these results comes back.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As DocClasseInfo
        Dim Data As New DocClasseInfo
        Using cn = New SqlConnection(ConStr)
            ' Fields are read by name through GetColumnName, so each name it returns must match a
            ' real column for select * to work here.
            Using cmd = New System.Data.SqlClient.SqlCommand("select * from [DocClasses] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                With cmd.Parameters
                    .AddWithValue("@Serial", Serial)
                End With
                Try
                    cn.Open()
                    Dim dr As SqlDataReader = cmd.ExecuteReader
                    If dr.Read Then
                        ' Serial is copied from the argument only when a row is read, which is
                        ' what lets a Serial of 0 mark a missing row.
                        Data.Serial = Serial
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Name))) Then Data.Name = dr(GetColumnName(EnumColumns.Name))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Doctype))) Then Data.Doctype = dr(GetColumnName(EnumColumns.Doctype))
                    End If
                    dr.Close() : dr = Nothing
                    cn.Close()
                Catch ex As System.Exception
                    LogError(ex, " :: DocClasses.LoadItem")
                    Data = Nothing
                End Try
            End Using
        End Using
        ' Runs after both Using blocks, so the cache is overwritten even when Data is Nothing
        ' after an exception.
        If UpdateInternalObj Then DataObj = Data
        Return Data
    End Function
    ''' <summary>
    ''' Serial 0 inserts a row and reports the new identity through SaveResult.Finish. Any other
    ''' serial updates that row and reports the same serial back. Failures are logged and returned
    ''' as a result with serial 0, never thrown, even inside a caller's transaction, so the caller
    ''' must check the result before committing.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Doctype As Integer, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult
        Dim cn As SqlConnection = Nothing
        Dim UseExistingTransaction As Boolean = False
        ' In a single-line If, every statement after Else belongs to the Else branch, so
        ' UseExistingTransaction becomes True only when a transaction was passed in.
        If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
        Dim Str As New StringBuilder
        If Serial = 0 Then 'New
            ' The output parameter @newcode receives the identity value produced by this insert,
            ' which is how a new serial reaches the caller.
            Str.Append("Insert Into DocClasses ([").Append(GetColumnName(EnumColumns.Name)).Append("],[").Append(GetColumnName(EnumColumns.Doctype)).Append("]) Values (@Name,@Doctype) set @newcode=@@identity")
        Else ' Update existing record
            Str.Append("UPDATE DocClasses SET [").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name,[").Append(GetColumnName(EnumColumns.Doctype)).Append("]= @Doctype where Serial=@Serial")
        End If
        Using cmd = New System.Data.SqlClient.SqlCommand(Str.ToString, cn)
            Str = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                ' Parameter names are built from GetColumnName, but the SQL text above names
                ' @Name, @Doctype and @Serial literally. The two must stay in step. Both
                ' statements get all four parameters, and each statement simply leaves unused the
                ' ones it does not reference.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Doctype), Doctype)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If UseExistingTransaction Then cmd.Transaction = DBTrans
            Try
                ' A caller's connection is neither opened nor closed here, since the owner of the
                ' transaction already holds it open.
                If Not UseExistingTransaction Then cn.Open()
                cmd.ExecuteNonQuery()
                ' Only an insert reads the output value. For example, Serial 0 with a new identity
                ' of 57 finishes the result with 57 and Success.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If Not UseExistingTransaction Then cn.Close()
                Res.Finish(Serial, Result.Success, "")
            Catch sqlX As System.Data.SqlClient.SqlException
                LogError(sqlX, " ::DocClasses.SaveData")
                ' SQL error number 2601 is reported as SavedBefore and every other SqlException as
                ' Error_. In both cases the serial in the result is 0.
                If sqlX.Number = 2601 Then Res.Finish(0, Result.SavedBefore, "") Else Res.Finish(0, Result.Error_, "")
            Catch ex As System.Exception
                LogError(ex, " ::DocClasses.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                ' Disposes only a connection this method created. A transaction's connection stays
                ' open for the caller.
                If Not UseExistingTransaction Then cn.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes the row by serial and reports Success whenever the command runs, even if no row
    ''' matched, because the affected count is not checked. res starts as Error_, the enum's zero
    ''' value.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As EnumDeleteDocClasse
                Dim res As EnumDeleteDocClasse
                Dim cn As SqlConnection = Nothing
                Dim UseExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
                Using cmd = New System.Data.SqlClient.SqlCommand("DELETE FROM DocClasses WHERE Serial=@Serial", cn)
                    cmd.CommandType = CommandType.Text
                    With cmd.Parameters
                        .AddWithValue("@Serial", Serial)
                    End With
                    Try
                        ' A command on a connection that has a pending transaction must be
                        ' enlisted in it, so the transaction is attached here instead of opening a
                        ' connection.
                        If UseExistingTransaction Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistingTransaction Then cn.Close()
                        res = EnumDeleteDocClasse.Success
                    Catch ex As System.Exception
                        LogError(ex, " ::DocClasses.DeleteItem")
                        ' Inside a caller's transaction, the failure is raised as a bare
                        ' Exception, with the details only in the log, so batch callers jump to
                        ' their rollback path. Without a transaction, Error_ is returned.
                        If UseExistingTransaction Then Throw New Exception
                        res = EnumDeleteDocClasse.Error_
                    Finally
                        If Not UseExistingTransaction Then cn.Dispose()
                    End Try
                End Using
                Return res
            End Function

    ''' <summary>
    ''' Deletes every listed serial as one unit. Without a caller transaction, it opens a connection
    ''' and a transaction, commits only after all deletes succeed, and rolls back on the first
    ''' failure. An empty list commits an empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim IsDeleted As Boolean = False
        Dim cn As SqlConnection = Nothing
        Dim UseExistingTransaction As Boolean = False
        If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
        Try
            If Not UseExistingTransaction Then
                cn.Open()
                ' DBTrans is ByRef, so the caller's variable holds this transaction during the call.
                ' It is set back to Nothing once committed or rolled back.
                DBTrans = cn.BeginTransaction
            End If
            Dim a As Integer
            For Each a In Serials
                ' DBTrans is never Nothing at this point, so DeleteItem throws rather than
                ' returning Error_. The result check is a second route into the Catch block.
                If DeleteItem(a, DBTrans) <> EnumDeleteDocClasse.Success Then Throw New Exception
            Next
            If Not UseExistingTransaction Then
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If
            ' Reached only after every delete ran, and after the commit when this method owns the
            ' transaction.
            IsDeleted = True
        Catch ex As System.Exception
            LogError(ex, " ::DocClasses.DeleteSomeItems")
            IsDeleted = False
            ' A caller's transaction is not rolled back here. The exception is rethrown so the
            ' caller decides, and the lines below run only for a transaction this method began.
            If UseExistingTransaction Then Throw New Exception
            ' DBTrans is still Nothing if cn.Open failed before BeginTransaction, so there is
            ' nothing to roll back in that case.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            cn.Dispose()
        End Try
        Return IsDeleted
    End Function

    ''' <summary>
    ''' Finds the serials matching the filters with GetDataTable on the same transaction, then
    ''' deletes them through the list overload. No rows matched gives an empty list and returns
    ''' True. A query that yielded no table returns False without deleting anything.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim IsDeleted As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' The eighth positional argument is DBTrans, so the lookup sees rows already changed
        ' inside the caller's transaction.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each r As DataRow In Ds.Tables(0).Rows
            Serials.Add(r(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then IsDeleted = True
        Return IsDeleted
    End Function

    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As System.Data.DataSet
        Dim Str As New StringBuilder : Dim PList As New List(Of SqlParameter)
        Dim IsPaging As Boolean = False
        ' Paging is on only when a RangeInfo is supplied and its Enable flag is set.
        If Not IsNothing(RowNumber) Then If RowNumber.Enable Then IsPaging = True
        With Str
            ' Everything after Else, including the nested If, belongs to the Else branch. So top N
            ' goes into this select only without paging; with paging it is applied to the outer
            ' select further down.
            If IsPaging Then .Append("with tbl as (select ") Else .Append("select ") : If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            For Each c As EnumColumns In Cols
                .Append(GetColumnName(c)).Append(",")
            Next
            If IsPaging Then 'For paging
                ' Row_number needs an ordering. It takes the sort columns, with the leading "
                ' order by " of GetSortQuery cut off by length, so that prefix text must not
                ' change. With sort columns and RandomResults, newid() follows them here.
                .Append("Row_number() over ( order by ")
                Dim IsSortInserted As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsSortInserted = False
                    End If
                Else
                    IsSortInserted = False
                End If
                ' With no sort columns, RandomResults has no effect on paging, and the order falls
                ' back to serial.
                If Not IsSortInserted Then
                    ' EnumColumns contains Serial, so this scan matches and paging falls back to
                    ' ordering by serial, unless a group by leaves serial out.
                    Dim SomeStr() As String = [Enum].GetNames(GetType(EnumColumns))
                    For indx As Integer = 0 To SomeStr.Length - 1
                        If SomeStr(indx).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then .Append("serial") : IsSortInserted = True : Exit For
                    Next
                    ' Reached only when a group by omits Serial. The first requested column orders
                    ' the rows instead, since an ungrouped column cannot appear here.
                    If Not IsSortInserted Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Without paging, the trailing comma after the last column is removed. With
                ' paging, it is kept to separate the last column from Row_number.
                .Remove(.Length - 1, 1)
            End If

            ' The fixed Serial<>0 condition means the where clause is never empty, so each filter
            ' fragment starts with its own " and " or " or " connector.
            .Append(" From [DocClasses] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            .Append(GetFilters(Filters, PList))
            ' Group by columns are listed without brackets, and each column in Cols must be
            ' grouped for the server to accept the query.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each c As EnumColumns In GroupBy
                        .Append(GetColumnName(c)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not IsPaging Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' t holds the whole common table expression up to ")select ", captured before top
                ' and the page range are added, so the count statement below counts every matching
                ' row, not just the page.
                Dim t As String = .ToString ' For Count
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Enable is already known to be True here. The between is inclusive, so FromValue
                ' 11 and ToValue 20 return 10 rows.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                .Append(" order by RowNumber")
                ' The batch ends with a second statement that reuses the expression. Fill
                ' therefore yields the page first and a one-row RowsCount table second.
                .Append(";").Append(t).Append(" count(*) as RowsCount from tbl")
                t = Nothing
            End If
        End With
        ' Tables are renamed d0, d1 and so on after Fill, so a paged result has d0 for the rows
        ' and d1 for the total.
        Dim ds As New DataSet("D")
        Dim cn As SqlConnection = Nothing
        ' No Open is issued, because SqlDataAdapter.Fill opens a closed connection and closes it
        ' again itself, and leaves an already open transaction connection as it was.
        If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection
        Using cmd = New System.Data.SqlClient.SqlCommand(Str.ToString, cn)
            Str = Nothing
            ' The parameters collected by GetFilters are moved onto the command, so their names
            ' must match those written into the SQL text.
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New SqlDataAdapter(cmd)
                Try
                    da.Fill(ds)
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As System.Exception
                    LogError(ex, " ::DocClasses.GetDataTable")
                    ' Inside a transaction, the error is rethrown with its full text. Otherwise
                    ' the DataSet comes back as it is, which may hold no tables, so callers check
                    ' Tables.Count.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Sends a DataTable's pending changes. Added rows are inserted and receive their new serial,
    ''' Modified rows are updated by PrimaryColumn, and Deleted rows go through DeleteItem.
    ''' Unchanged rows are skipped, and row states are left as they were. Columns lists the written
    ''' columns and must not include PrimaryColumn, whose parameter is added separately for updates.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        ' QueryStr builds the insert and InsertStr builds the update. For example, Columns {Name,
        ' Doctype} with PrimaryColumn Serial give Insert Into DocClasses ([Name],[Doctype]) values
        ' (@Name,@Doctype); set @newcode=@@identity and Update DocClasses set
        ' Name=@Name,Doctype=@Doctype where Serial=@Serial.
        Dim QueryStr As New StringBuilder("Insert Into DocClasses (")
        Dim Ok As Boolean
        Dim InsertStr As New StringBuilder("Update DocClasses set ")
        Dim ParamStr As New StringBuilder
        For Each s As EnumColumns In Columns
            QueryStr.Append("[").Append(GetColumnName(s)).Append("]").Append(",")
            If ParamStr.Length <> 0 Then ParamStr.Append(",")
            ParamStr.Append("@").Append(GetColumnName(s))
            InsertStr.Append(GetColumnName(s)).Append("=@").Append(GetColumnName(s)).Append(",")
        Next
        QueryStr.Remove(QueryStr.Length - 1, 1)
        QueryStr.Append(") values (").Append(ParamStr.ToString).Append("); set @newcode=@@identity")
        ParamStr = Nothing
        InsertStr.Remove(InsertStr.Length - 1, 1)
        InsertStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim cn As SqlConnection = Nothing
        Dim UseExistingTransaction As Boolean = False
        If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
        ' One command is reused for every row, with its text and parameters swapped per row, and
        ' it is bound to whichever transaction is in effect.
        Using cmd As New System.Data.SqlClient.SqlCommand("", cn)
            Try
                If Not UseExistingTransaction Then
                    cn.Open()
                    ' DBTrans is ByRef, so the caller's variable holds this transaction until it
                    ' is committed or rolled back and set back to Nothing.
                    DBTrans = cn.BeginTransaction
                End If
                cmd.Transaction = DBTrans
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then cmd.CommandText = QueryStr.ToString Else cmd.CommandText = InsertStr.ToString
                            With cmd.Parameters
                                ' Parameters from the previous row are cleared so a row never runs
                                ' with stale values or duplicate names.
                                .Clear()

                                For Each s As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(s), dr(GetColumnName(s)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            If dr.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column, which
                                ' the table must therefore contain even when Columns leaves it
                                ' out.
                                dr(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' The current values of a deleted row cannot be read, so its Serial comes
                            ' from the Original version. With the transaction passed, a failed
                            ' delete raises and aborts the batch.
                            DeleteItem(dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not UseExistingTransaction Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    cn.Close()
                End If
                ' Ok becomes True only after every row was sent and, for an owned transaction,
                ' committed.
                Ok = True
            Catch ex As System.Exception
                LogError(ex, " ::DocClasses.UpdateDataTable")
                Ok = False
                ' Like DeleteSomeItems, a caller's transaction is left to the caller and the
                ' failure is rethrown as a bare Exception. Only an owned transaction is rolled
                ' back and its connection disposed.
                If UseExistingTransaction Then Throw New Exception
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                cn.Dispose()
            End Try
        End Using
        Return Ok
    End Function


    ''' <summary>
    ''' Maps the first table of GetDataTable to DocClasseInfo objects and fills only the columns
    ''' asked for. Others keep their defaults of 0 and "". Any exception, including a query that
    ''' returned no table, makes the result Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of DocClasseInfo)
        Dim DataObjs As New List(Of DocClasseInfo)
        Try
            ' RandomResults is not passed and no transaction is used, so this always reads
            ' committed data in the given or default order.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DataObj As New DocClasseInfo
                For Each c As EnumColumns In Cols
                    Select Case c
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr(GetColumnName(c))) Then DataObj.Serial = dr(GetColumnName(c))
                        Case EnumColumns.Name
                            If Not IsDBNull(dr(GetColumnName(c))) Then DataObj.Name = dr(GetColumnName(c))
                        Case EnumColumns.Doctype
                            If Not IsDBNull(dr(GetColumnName(c))) Then DataObj.Doctype = dr(GetColumnName(c))

                    End Select
                Next
                DataObjs.Add(DataObj)
            Next
        Catch ex As System.Exception
            LogError(ex, " :: DocClasses.GetListDataObj")
            DataObjs = Nothing
        End Try
        Return DataObjs
    End Function

    'Parameters Collection
    Public Function GetObject(ByVal Serial As Integer, ByVal Name As String, ByVal Doctype As Integer) As DocClasseInfo
        ' Builds an item from the given values without touching the database or the DataObj cache.
        Dim DataObj As New DocClasseInfo
        With DataObj
            .Serial = Serial
            .Name = Name
            .Doctype = Doctype
        End With
        Return DataObj
    End Function

    ''' <summary>
    ''' Default indexed property, so dao(5) reads or writes the name of serial 5. The setter writes
    ''' the table unless UpdateDB is False, and it updates the cache separately under
    ''' UpdateInternalObj.
    ''' </summary>
    Default Public Property [Name](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As String
        Get
            ' Once LoadItem has set DataObj for this Serial, the cached value is returned.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            ' On a miss, LoadItem also replaces DataObj with the loaded item, so later reads of
            ' the same serial come from the cache.
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim str As New StringBuilder("Update DocClasses set ")
                Dim ColumnName As String = GetColumnName(EnumColumns.Name)
                ' The serial is written into the text as an Integer, and only the new name travels
                ' as a parameter.
                str.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
                Using cmd = New System.Data.SqlClient.SqlCommand(str.ToString, cn)
                    str = Nothing
                    cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If UseExistingTransaction Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistingTransaction Then cn.Close()
                    Catch ex As System.Exception
                        ' Unlike SaveData, a failed write always throws, with the original as
                        ' InnerException. Only the path without a transaction logs it first.
                        If UseExistingTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::DocClasses.Name")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UseExistingTransaction Then cn.Dispose()
                    End Try
                End Using
            End If
            ' This check is independent of UpdateDB, so the cache can be changed without writing
            ' the table.
            If UpdateInternalObj Then
                ' Only a cache that already holds this Serial is updated.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Name: the getter is served from DataObj when its Serial matches and
    ''' otherwise from LoadItem, and the setter writes one column by serial and then refreshes a
    ''' matching cache.
    ''' </summary>
    Public Property Doctype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Doctype
            ' A miss loads the whole item and replaces DataObj with it, just as reading Name does.
            Return CheckLoaded(LoadItem(Serial), Serial).Doctype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim str As New StringBuilder("Update DocClasses set ")
                Dim ColumnName As String = GetColumnName(EnumColumns.Doctype)
                ' For example, serial 5 gives Update DocClasses set [Doctype]=@Doctype where
                ' Serial=5.
                str.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then cn = New SqlConnection(ConStr) Else cn = DBTrans.Connection : UseExistingTransaction = True
                Using cmd = New System.Data.SqlClient.SqlCommand(str.ToString, cn)
                    str = Nothing
                    cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If UseExistingTransaction Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistingTransaction Then cn.Close()
                    Catch ex As System.Exception
                        ' A failed write throws in both cases, wrapping the original. The log
                        ' entry is written only when the connection is not a caller's.
                        If UseExistingTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::DocClasses.Doctype")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UseExistingTransaction Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' An item cached for another serial is left untouched, and no load happens here.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Doctype = value
            End If
        End Set
    End Property


    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Doctype
                Return "Doctype"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' For example, a descending sort on Name followed by Serial gives " order by [Name]
    ''' desc,[Serial]". With RandomResults it also gets ",newid()". RandomResults alone gives "
    ''' order by newid() ", and nothing at all gives "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim str As New StringBuilder
        With str
            Dim s As SortColumn
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each s In SortCols
                        .Append("[").Append(GetColumnName(s.Column)).Append("]").Append(IIf(s.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If RandomResults Then
                ' A non-empty builder here can only mean a sort list was written, so newid() joins
                ' it as a final tie-breaker.
                If str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return str.ToString
    End Function

    Private Function GetFilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim str As New StringBuilder
        If Not IsNothing(Filters) Then
            Dim IsOk As Boolean = True 'To detect cases where filters values are not inserted(ex: Comboboxes not selected)
            With str
                For Each f As Criteria In Filters
                    IsOk = True
                    ' A disabled range is skipped whole, connector and brackets included. Every
                    ' other criterion is written.
                    If f.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(f.KeyValue) Then
                            Dim FilterRange As RangeInfo = f.KeyValue
                            IsOk = FilterRange.Enable
                        End If
                    End If
                    If IsOk Then
                        Select Case f.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_ : 'none
                        End Select
                        Select Case f.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case f.Operation
                            ' Contains is written in function form: the operator text, then "("
                            ' column ", " value ")".
                            Case EnumOperation.Contains : .Append(GetOperation(f.Operation)).Append("(")
                        End Select
                        Select Case f.ColName
                            ' With NoColumnName, no column is written, and parameter names start
                            ' with "@" and the count alone.
                            Case EnumColumns.NoColumnName ' No op
                            Case Else : .Append(GetColumnName(f.ColName))
                        End Select

                        Select Case f.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation ' No Op Needed
                            Case Else : .Append(GetOperation(f.Operation))
                        End Select
                        Select Case f.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(f.ColName) & PList.Count
                                Select Case f.Operation
                                    ' Contains passes the words through GetSearchQuery so they are
                                    ' joined by the criterion's ContainsType.
                                    Case EnumOperation.Contains : PList.Add(New SqlParameter(PName, GetSearchQuery(f.KeyValue.ToString, f.ContainsType)))
                                    Case Else : PList.Add(New SqlParameter(PName, f.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            ' Integer lists and Int values go into the text directly. CInt makes
                            ' sure only a number is written for Int.
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(f.KeyValue))
                            Case EnumDataType.Int : .Append(CInt(f.KeyValue))
                            Case EnumDataType.RangeValues
                                ' For example, a Doctype range with PList already holding one
                                ' parameter writes "@Doctype1 And @Doctype2", holding FromValue
                                ' and ToValue.
                                If IsOk Then
                                    With DirectCast(f.KeyValue, RangeInfo)
                                        ' The range is written as two parameters joined by And.
                                        Dim PName As String = "@" & GetColumnName(f.ColName) & PList.Count
                                        PList.Add(New SqlParameter(PName, .FromValue))
                                        str.Append(PName).Append(" And ")
                                        PName = "@" & GetColumnName(f.ColName) & PList.Count
                                        PList.Add(New SqlParameter(PName, .ToValue))
                                        str.Append(PName)
                                    End With
                                End If
                            Case EnumDataType.No_DATA 'No Data Needed
                            Case Else
                                ' Any other data type is passed as a parameter with KeyValue as it
                                ' is, letting SqlClient infer the type.
                                Dim PName As String = "@" & GetColumnName(f.ColName) & PList.Count
                                PList.Add(New SqlParameter(PName, f.KeyValue))
                                .Append(PName)
                        End Select
                        Select Case f.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select

                        Select Case f.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return str.ToString
    End Function
    'Function to construct a SearchQuery from a search string of keywords
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' For example, with OR_, the words red blue become red Or blue, and doubled spaces add
        ' nothing.
        Dim SearchStr As New StringBuilder
        ' Splitting on spaces drops the empty tokens of doubled spaces. An empty input returns "".
        Dim SomeWords() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim IsApproximate As Boolean = False
        With SearchStr
            ' Words inside a quoted phrase are joined with " near " instead of the ContainsType
            ' connector. A token with an odd number of quotes toggles phrase mode. For example, red "big
            ' box" car with And_ gives: red And "big near box" And car.
            While i < SomeWords.Length
                If i <> 0 Then
                    If IsApproximate Then
                        ' A lone quote token gets no " near " before or after it. For example, the
                        ' tokens ", big, box, " give "big near box", with the quotes attached
                        ' directly to the words.
                        If (SomeWords(i - 1) <> """") And (SomeWords(i) <> """") Then .Append(" near ")
                        'Case in the search of matches in the middle of phrases, The start and end quotation marks are not considered matches(should be ignored)
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                            Case Else 'none
                        End Select
                    End If
                End If
                ' The number of quotes in a token is its length minus its length without quotes.
                ' An odd count opens or closes a phrase.
                If (SomeWords(i).Length - SomeWords(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsApproximate Then
                        IsApproximate = False
                    Else
                        IsApproximate = True
                    End If
                End If
                SearchStr.Append(SomeWords(i))
                i += 1
            End While
        End With
        Return SearchStr.ToString
    End Function
    'Function to strip a sentence from noise words
    Function StripNoiseWords(ByVal s As String) As String
        ' Matches one listed word, digit, symbol or single letter as a whole word, with one
        ' optional whitespace character on each side.
        Dim sNoiseWordsPattern As String = "\s?\b(?:" &
        "about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|" &
        "been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|" &
        "for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|" &
        "just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|" &
        "our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|" &
        "them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|" &
        "we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|" &
        "j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' For example, "The red box" becomes " red box", the whitespace collapse below leaves it
        ' unchanged, and Trim returns "red box".
        Dim output As String = Regex.Replace(s, sNoiseWordsPattern, " ", RegexOptions.IgnoreCase)
        output = Regex.Replace(output, "\s+", " ")
        Return output.Trim
    End Function

    'IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls '

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only DataObj is released. _TableCache is kept, and the disposing flag is not consulted.
        ' disposedValue makes repeated calls do nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        disposedValue = True
    End Sub

#Region " IDisposable - Dispose() "
    'Dispose()

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put clean-up code in dispose(ByVal disposing As Boolean) above.
        Dispose(True)

        ' Take yourself off the Garbage Collector's finalization queue to prevent finalize from getting called On a Class which has been disposed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Holds the whole unfiltered table loaded by GetDocClasses. It stays in use until
    ''' ClearInternalCache sets it back to Nothing.
    ''' </summary>
    Private _TableCache As DataTable = Nothing
    ''' <summary>
    ''' Loads Doctype, Serial and Name, filtered to one doctype unless ShowAll is given. Errors are
    ''' logged and Nothing is returned, including the case where the query produced no table.
    ''' </summary>
    Public Function GetDocTypesTable_LoadFromDB_NoExceptionHandling(ByVal _DocTypeFilter As EnumDocClassesCategories) As DataTable
        Dim Res As DataTable
        Try
            Dim cols As New List(Of EnumColumns)
            Dim filters As New List(Of Criteria)
            With cols
                .Add(EnumColumns.Doctype)
                .Add(EnumColumns.Serial)
                .Add(EnumColumns.Name)
            End With
            If _DocTypeFilter <> EnumDocClassesCategories.ShowAll Then
                With filters
                    ' GetFilters writes Int criteria inline with CInt, so the doctype column is
                    ' compared with the numeric value of the enum member.
                    .Add(New Criteria(EnumColumns.Doctype, EnumDataType.Int, _DocTypeFilter, EnumOperation.Equal))
                End With
            End If
            Res = GetDataTable(cols, filters).Tables(0)
        Catch ex As System.Exception
            LogError(ex, "@DocClasses_DAO.GetDocTypesTable_LoadFromDB_NoExceptionHandling")
            Res = Nothing
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Loads the full table once, then filters and sorts a view in memory and returns a new copy
    ''' per call. Rows written after the first load are not seen until ClearInternalCache. A failed
    ''' load leaves the cache Nothing, so the next call tries again.
    ''' </summary>
    Public ReadOnly Property GetDocClasses(ByVal _DocTypeFilter As EnumDocClassesCategories) As DataTable
        Get
            If IsNothing(_TableCache) Then _TableCache = GetDocTypesTable_LoadFromDB_NoExceptionHandling(EnumDocClassesCategories.ShowAll)
            Using dv As New DataView(_TableCache)
                ' The numeric enum value is written into the filter, so SupplierDiscountTypes, for
                ' example, keeps rows whose doctype is 2.
                If _DocTypeFilter <> EnumDocClassesCategories.ShowAll Then dv.RowFilter = "doctype=" & CInt(_DocTypeFilter)
                dv.Sort = "name"
                Return dv.ToTable
            End Using
        End Get
    End Property

    Public Sub ClearInternalCache()
        ' The next GetDocClasses call reloads from the database. DataObj is not affected.
        _TableCache = Nothing
    End Sub

    ''' <summary>
    ''' Returns a caption in the current Lang for each category. For the four named categories, a
    ''' language other than Arabic or English falls out of the inner Select to the final Return
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetDocClassCategoryName_Plural(_ClassCategory As EnumDocClassesCategories) As String
        Select Case _ClassCategory
            Case EnumDocClassesCategories.ClientDiscountsTypes
                Select Case [Lang]
                    Case SoftexEngine.Languages.Arabic : Return "أنواع خصومات العملاء"
                    Case SoftexEngine.Languages.English : Return "Clients Discounts Types"
                End Select
            Case EnumDocClassesCategories.Sales_and_SalesReturn_Documents
                Select Case [Lang]
                    Case SoftexEngine.Languages.Arabic : Return "تصنيفات مستندات البيع"
                    Case SoftexEngine.Languages.English : Return "Sales Vouchers Categories"
                End Select
            Case EnumDocClassesCategories.SupplierDiscountTypes
                Select Case [Lang]
                    Case SoftexEngine.Languages.Arabic : Return "أنواع خصومات الموردين"
                    Case SoftexEngine.Languages.English : Return "Suppliers Discounts Types"
                End Select
            Case EnumDocClassesCategories.Purchases_and_PurchasesReturn_Documents
                Select Case [Lang]
                    Case SoftexEngine.Languages.Arabic : Return "تصنيفات مستندات المشتريات"
                    Case SoftexEngine.Languages.English : Return "Purchases Vouchers Types"
                End Select

            ' ShowAll and any unlisted value use shared translation text rather than the inline
            ' strings.
            Case EnumDocClassesCategories.ShowAll : Return MC_SharedTranslation.MC_Translation.AllData_CommonValues.AllData
            Case Else : Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified
        End Select
        Return Nothing
    End Function
    'Check If This Item Can Be Deleted
    Public Function CanDelete_WithoutExceptionHandling(_DocClassSerial As Integer, _DocClassType As EnumDocClassesCategories) As Boolean
        ' Res reports True only when no referencing row is counted. Purchases documents, ShowAll
        ' and any failure all give False.
        Dim Res As Boolean
        Using cn As New SqlConnection(ConStr)
            Try
                Using cm As New SqlClient.SqlCommand("", cn)
                    ' Each category counts references in its own table: cmoves.groupkey for client
                    ' discounts, documents.docclass for sales documents, and suppmoves.groupkey
                    ' for supplier discounts.
                    Select Case _DocClassType
                        Case EnumDocClassesCategories.ClientDiscountsTypes
                            cm.CommandText = "select count(*) from cmoves where groupkey=@docclass"
                            With cm.Parameters
                                .AddWithValue("@docclass", _DocClassSerial)
                            End With
                            cn.Open()
                            ' ExecuteScalar returns an Object, and this comparison with 0 is made
                            ' at run time.
                            If cm.ExecuteScalar = 0 Then
                                Res = True
                            Else
                                Res = False
                            End If
                            cn.Close()
                        Case EnumDocClassesCategories.Sales_and_SalesReturn_Documents
                            cm.CommandText = "select count(*) from documents where docclass=@docclass"
                            With cm.Parameters
                                .AddWithValue("@docclass", _DocClassSerial)
                            End With
                            cn.Open()
                            If cm.ExecuteScalar = 0 Then
                                Res = True
                            Else
                                Res = False
                            End If
                            cn.Close()
                        Case EnumDocClassesCategories.SupplierDiscountTypes
                            cm.CommandText = "select count(*) from suppmoves where groupkey=@docclass"
                            With cm.Parameters
                                .AddWithValue("@docclass", _DocClassSerial)
                            End With
                            cn.Open()
                            If cm.ExecuteScalar = 0 Then
                                Res = True
                            Else
                                Res = False
                            End If
                            cn.Close()
                        Case Else : Res = False
                    End Select
                End Using
            Catch ex As System.Exception
                LogError(ex, "DocClasses_DAO.CanDelete_WithoutExceptionHandling")
                Res = False
            End Try
        End Using
        Return Res
    End Function
    '''''''''''''''''''''''''''''''''''EnumClasses''''''''''''''''''''''''''''
    Public Enum EnumColumns
        ''' <summary>
        ''' Serial is explicitly 0, so a SortColumn or Criteria whose column was never set points at
        ''' Serial.
        ''' </summary>
        Serial = 0
        Name
        Doctype
        ''' <summary>
        ''' Maps to "" in GetColumnName, so a criterion can carry a value or operator without a
        ''' column.
        ''' </summary>
        NoColumnName
    End Enum

    Public Enum EnumDeleteDocClasse
        ''' <summary>
        ''' Error_ is the zero value, so an unassigned result reads as Error_.
        ''' </summary>
        Error_
        Success
    End Enum

    ''' <summary>
    ''' The numeric values matter because they are stored in the doctype column and written into
    ''' filters. ShowAll is 3, so Purchases_and_PurchasesReturn_Documents is 4.
    ''' </summary>
    Public Enum EnumDocClassesCategories
        Sales_and_SalesReturn_Documents
        ClientDiscountsTypes
        SupplierDiscountTypes
        ShowAll
        Purchases_and_PurchasesReturn_Documents
    End Enum
    '''''''''''''''''''''''''''''''''''Inner Classes'''''''''''''''''''''''
    Public Class SortColumn
        ''' <summary>
        ''' Starts as Serial, the zero member, until the constructor sets it.
        ''' </summary>
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col : IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' One condition for GetFilters. ConditionType is the connector written before it, Position
    ''' adds an opening or closing bracket, and ContainsType joins the words of a Contains search.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        ''' <summary>
        ''' Starts as a bare Object. A Txt criterion built with the empty constructor would send
        ''' that object's text unless KeyValue is set.
        ''' </summary>
        Public [KeyValue] As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or
        ''' <summary>
        ''' Leaves every field at its default, so ColName is Serial and ConditionType is the enum's
        ''' zero member until set.
        ''' </summary>
        Public Sub New()
        End Sub
#Region "Initialize Criteria"
        ''' <summary>
        ''' Defaults give an And connector, no brackets and And between Contains words, matching the
        ''' usual case of one more condition after Serial&lt;&gt;0.
        ''' </summary>
        Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Me.Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
#End Region
    End Class
End Class
