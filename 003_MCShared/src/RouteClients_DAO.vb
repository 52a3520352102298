' Provides data access for the RouteClients table on SQL Server. It loads one record, saves
' through a stored procedure, deletes one row or a batch, builds filtered, sorted and paged
' queries, applies a DataTable's pending changes, and reads or writes single columns through
' properties. Queries and write methods that take an optional SqlTransaction run on its connection
' and leave commit, rollback and closing to the caller; DeleteItem, DeleteSomeItems, GetDataTable
' and UpdateDataTable then rethrow failures so the caller can roll back. Without a transaction,
' each call opens and disposes its own connection, and the batch methods open their own
' transaction so that one failing row undoes the whole batch. Column names come from
' GetColumnName, and filter values are bound as numbered parameters by Getfilters and
' AddFilterParameter. LoadItem and the column properties share one cached RouteClientInfo.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' No connection is kept between calls: each query builds one from ConStr or borrows a passed
''' transaction's connection, so the DataObj cache is the only state an instance holds.
''' </summary>
Public Class RouteClients_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Cache read by the column properties. It holds one record, and answers only for the
    ''' serial it holds.
    ''' </summary>
    Private DataObj As RouteClientInfo = Nothing

    Sub New(_ConStr As String, _DBName As String)

        ' Both values go straight to the SoftexDAO constructor; nothing else is set here, so
        ' DataObj starts empty.
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads the row with a matching Serial and copies each non-null column into a new
    ''' RouteClientInfo; null columns keep their defaults (0, an empty Remarks, the default Date).
    ''' If no row matches, the result is an empty object with Serial 0. If the query fails, the
    ''' error is logged and Nothing is returned. With UpdateInternalObj left True, whatever is
    ''' returned replaces the DataObj cache that the column properties read, even Nothing or the
    ''' empty object.
    ''' </summary>
    Public Overloads Function [LoadItem](ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As RouteClientInfo

        Dim TempObj As New RouteClientInfo()

        Using _Connection As New SqlConnection(ConStr)
            ' Serial is bound as a parameter. select * returns every column, but only Client,
            ' Scode, Remarks, Route and Servernow are copied from the reader.
            Using _Command As New SqlCommand("select * from [RouteClients] where [" + GetColumnName(EnumColumns.Serial) + "]=@Serial", _Connection)
                _Command.Parameters.AddWithValue("@Serial", Serial)
                Try
                    _Connection.Open()
                    Dim _Reader As SqlDataReader = _Command.ExecuteReader()
                    If _Reader.Read Then
                        ' Serial comes from the argument, not the reader, and is set only once a
                        ' row is found, so a miss leaves it at 0.
                        TempObj.Serial = Serial
                        If Not IsDBNull(_Reader.Item(GetColumnName(EnumColumns.Client))) Then _
                            TempObj.Client = _Reader.Item(GetColumnName(EnumColumns.Client))
                        If Not IsDBNull(_Reader.Item(GetColumnName(EnumColumns.Scode))) Then _
                            TempObj.Scode = _Reader.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(_Reader.Item(GetColumnName(EnumColumns.Remarks))) Then _
                            TempObj.Remarks = _Reader.Item(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(_Reader.Item(GetColumnName(EnumColumns.Route))) Then _
                            TempObj.Route = _Reader.Item(GetColumnName(EnumColumns.Route))
                        If Not IsDBNull(_Reader.Item(GetColumnName(EnumColumns.Servernow))) Then _
                            TempObj.Servernow = _Reader.Item(GetColumnName(EnumColumns.Servernow))
                    End If
                    _Reader.Close() : _Reader = Nothing
                    _Connection.Close()
                Catch ex As Exception
                    LogError(ex, " :: RouteClients.LoadItem")
                    ' Any failure, including one while copying a column, yields Nothing rather
                    ' than a partly filled object.
                    TempObj = Nothing
                End Try
            End Using
        End Using

        ' This runs after the connection is gone, so the cache is replaced on success, on a miss
        ' and on failure alike.
        If UpdateInternalObj Then DataObj = TempObj

        Return TempObj
    End Function

    Public Overloads Function SaveData(ByVal Serial As Integer, ByVal Client As Integer, ByVal Scode As Integer, ByVal Remarks As String, ByVal Route As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SoftexDAO.SaveResult

        Dim ReturnObj As New SaveResult()
        Dim _Connection As SqlConnection = Nothing
        Dim InTrans As Boolean = False

        If IsNothing(DBTrans) Then
            _Connection = New SqlConnection(ConStr)
        Else
            _Connection = DBTrans.Connection
            InTrans = True
        End If

        Using _Command As New SqlCommand("AddRouteClient", _Connection)
            _Command.CommandType = CommandType.StoredProcedure
            With _Command.Parameters
                .AddWithValue("@" + GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" + GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" + GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" + GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" + GetColumnName(EnumColumns.Route), Route)
                ' @newcode must be declared as an output parameter for the procedure's new serial
                ' to come back; it is read only when Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If InTrans Then _Command.Transaction = DBTrans
            Try
                If Not InTrans Then _Connection.Open()
                _Command.ExecuteNonQuery()
                ' Example: SaveData(0, ...) with the procedure setting @newcode to 42 finishes
                ' with 42 and Success, while SaveData(7, ...) finishes with 7.
                If Serial = 0 Then Serial = _Command.Parameters("@newcode").Value
                If Not InTrans Then _Connection.Close()
                ReturnObj.Finish(Serial, Result.Success)
            Catch ex As SqlException
                LogError(ex, " ::RouteClients.SaveData")
                ' SQL Server raises error 2601 for a duplicate key in a unique index. That case is
                ' reported as SavedBefore and other SQL errors as Error_, both with serial 0.
                If ex.Number = 2601 Then
                    ReturnObj.Finish(0, Result.SavedBefore)
                Else
                    ReturnObj.Finish(0, Result.Error_)
                End If
            Catch ex As Exception
                LogError(ex, " ::RouteClients.SaveData")
                ReturnObj.Finish(0, Result.Error_)
            Finally
                ' A transaction's connection belongs to its caller and is not disposed here.
                If Not InTrans Then _Connection.Dispose()
            End Try
        End Using
        Return ReturnObj
    End Function

    Public Overloads Function DeleteItem(Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteRouteClient

        Dim ReturnResult As EnumDeleteRouteClient

        Dim _Connection As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Connection = New SqlConnection(ConStr)
        Else
            _Connection = DBTrans.Connection
            InTrans = True
        End If

        Using _Command As New SqlCommand("DeleteRouteClient", _Connection)
            _Command.CommandType = CommandType.StoredProcedure
            With _Command.Parameters
                ' @errtxt is an NVarChar(100) output, and its text is compared as a string.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If InTrans Then
                    _Command.Transaction = DBTrans
                Else
                    _Connection.Open()
                End If
                _Command.ExecuteNonQuery()
                ' Output parameter values stay readable on the command after its connection is
                ' closed.
                If Not InTrans Then _Connection.Close()
                Dim ErrStr As String = _Command.Parameters("@errtxt").Value.ToString
                If ErrStr = "1" Then
                    ReturnResult = EnumDeleteRouteClient.Success
                Else
                    ' This throw sits inside the same Try, so the catch below logs it and throws
                    ' again toward the caller.
                    If InTrans Then Throw New System.Exception()
                End If
            Catch ex As Exception
                LogError(ex, " ::RouteClients.DeleteItem")
                If InTrans Then Throw New System.Exception()
                ReturnResult = EnumDeleteRouteClient.Error_
            Finally
                If Not InTrans Then _Connection.Dispose()
            End Try
        End Using

        Return ReturnResult
    End Function

    ''' <summary>
    ''' Deletes every listed serial as one unit. Without a transaction, it opens a connection and a
    ''' transaction, passes them to DeleteItem for each serial, and commits only if all succeed; the
    ''' first failure rolls back everything already deleted and returns False. With a caller's
    ''' transaction it only deletes, and it throws on failure, leaving commit or rollback to the
    ''' caller. An empty list deletes nothing and returns True.
    ''' </summary>
    Public Overloads Function DeleteSomeItems(Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim ReturnResult As Boolean = False
        Dim _Connection As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Connection = New SqlConnection(ConStr)
        Else
            _Connection = DBTrans.Connection
            InTrans = True
        End If
        Try
            If Not InTrans Then
                _Connection.Open()
                ' DBTrans is ByRef and holds the transaction created here during the call. It is
                ' set back to Nothing once committed or rolled back.
                DBTrans = _Connection.BeginTransaction()
            End If
            For Each Serial As Integer In Serials
                ' DBTrans is set by now on both paths, so DeleteItem runs in transaction mode and
                ' throws on any failure, which jumps straight to the catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteRouteClient.Success Then Throw New System.Exception()
            Next
            If Not InTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                _Connection.Close()
            End If
            ReturnResult = True
        Catch ex As Exception
            LogError(ex, " ::RouteClients.DeleteSomeItems")
            ReturnResult = False
            ' With a caller's transaction, nothing is rolled back or disposed here; the caller
            ' receives a new, bare exception.
            If InTrans Then Throw New System.Exception()
            ' DBTrans can still be Nothing if opening the connection or starting the transaction
            ' failed.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            _Connection.Dispose()
        End Try
        Return ReturnResult
    End Function

    ''' <summary>
    ''' Finds the serials that match the filters with a Serial-only GetDataTable query, then deletes
    ''' them through the list overload, so the same transaction rules apply. Filters join onto the
    ''' query's where clause exactly as in GetDataTable. When no row matches, the empty list still
    ''' returns True.
    ''' </summary>
    Public Overloads Function DeleteSomeItems(Filters As List(Of RouteClients_DAO.Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim ReturnResult As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        Dim Ds As DataSet = Me.GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' A DataSet with no tables means GetDataTable failed outside a transaction, since it logs
        ' and returns an empty set there; inside a transaction it would have thrown instead.
        If Ds.Tables.Count = 0 Then Return False
        For Each DataRow As DataRow In Ds.Tables(0).Rows
            Serials.Add(DataRow(GetColumnName(EnumColumns.Serial)))
        Next
        If Me.DeleteSomeItems(Serials, DBTrans) Then _
            ReturnResult = True
        Return ReturnResult
    End Function

    ''' <summary>
    ''' Builds one select on RouteClients from the chosen columns, filters, grouping and sort order,
    ''' runs it, and returns the result sets as tables renamed d0, d1 and so on. Rows with Serial 0
    ''' are always excluded. With RowNumber enabled the query is paged: a CTE numbers the rows, the
    ''' first table holds rows FromValue through ToValue, and a second table holds the total as
    ''' RowsCount. Failures return an empty DataSet outside a transaction and throw inside one.
    ''' </summary>
    Public Overloads Function GetDataTable(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim CommandString As New StringBuilder()
        Dim PList As New List(Of SqlParameter)
        Dim DoRowsNumbering As Boolean = False
        ' RowNumber may be Nothing; only an enabled RangeInfo turns paging on.
        If Not IsNothing(RowNumber) Then If RowNumber.Enable Then DoRowsNumbering = True
        With CommandString
            If DoRowsNumbering Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: Cols {Serial, Client}, ResultsCount 10 and no filters or sort give
                ' "select  top 10 Serial,Client From [RouteClients] where Serial<>0" once the
                ' trailing comma is removed below. When paging, top goes on the outer query
                ' instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            If DoRowsNumbering Then
                .Append("Row_number() over ( order by ")
                Dim SortColDone As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ". That prefix is
                        ' cut off here because Row_number already supplies its own ORDER BY.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortColDone = False
                    End If
                Else
                    SortColDone = False
                End If
                ' Row_number needs an ORDER BY. With no sort columns the numbering falls back
                ' to serial, which EnumColumns contains, so the Cols(0) fallback is reached
                ' only when a group by leaves serial out.
                If Not SortColDone Then
                    ' Enum names are matched against serial case-insensitively, and the column is
                    ' written as lower-case serial.
                    Dim AllLinesNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To AllLinesNames.Length - 1
                        If AllLinesNames(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortColDone = True
                            Exit For
                        End If
                    Next
                    If Not SortColDone Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Without paging, this removes the trailing comma after the last column; with
                ' paging, that comma instead separates the columns from Row_number.
                .Remove(.Length - 1, 1)
            End If
            ' Each filter supplies its own leading and or or, so filters attach to this Serial<>0
            ' test; a first filter with And_ gives "where Serial<>0 and ...".
            .Append(" From [RouteClients] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters fills PList with the bound values, which are attached to the command
            ' further down.
            .Append(Getfilters(Filters, PList))
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each GCol As EnumColumns In GroupBy
                        .Append(GetColumnName(GCol)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If Not DoRowsNumbering Then
                ' Without paging, the sort goes at the end of the statement; with RandomResults it
                ' also orders by newid().
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Captures the CTE text up to and including ")select" so the count query below can
                ' reuse the same CTE.
                Dim TblWithoutCTE As String = .ToString()
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' FromValue and ToValue are inclusive and converted with CInt; for example, 21
                    ' and 40 return the second page of 20 rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Paged example with Cols {Serial} and rows 1 to 20: "with tbl as (select
                ' Serial,Row_number() over ( order by serial) as 'RowNumber' From [RouteClients]
                ' where Serial<>0 )select  * from tbl where RowNumber between 1 and 20 order by
                ' RowNumber;" followed by the same CTE and "select  count(*) as RowsCount from
                ' tbl", which becomes table d1.
                .Append(";").Append(TblWithoutCTE).Append(" count(*) as RowsCount from tbl")
                TblWithoutCTE = Nothing
            End If
        End With
        Dim _DataSet As New DataSet("D")
        Dim _Connection As SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            _Connection = New SqlConnection(ConStr)
        Else
            _Connection = DBTrans.Connection
        End If
        Using _Command As New SqlCommand(CommandString.ToString(), _Connection)
            CommandString = Nothing
            If PList.Count > 0 Then
                For Each Param As SqlParameter In PList
                    _Command.Parameters.Add(Param)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' A command on a connection with a pending local transaction must be given that
            ' transaction, or SqlClient refuses to execute it.
            If Not IsNothing(DBTrans) Then _Command.Transaction = DBTrans
            Using _DAdapter As New SqlDataAdapter(_Command)
                Try
                    ' SqlDataAdapter.Fill opens a closed connection and closes it again
                    ' afterwards, so no explicit Open is needed; a transaction's already-open
                    ' connection stays open.
                    _DAdapter.Fill(_DataSet)
                    For i As Integer = 0 To _DataSet.Tables.Count - 1
                        _DataSet.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::RouteClients.GetDataTable")
                    ' Inside a transaction, the error is thrown with the full exception text as
                    ' its message; outside, the empty DataSet is returned.
                    If Not IsNothing(DBTrans) Then Throw New System.Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return _DataSet
    End Function

    ''' <summary>
    ''' Writes a DataTable's pending changes to RouteClients in one transaction. Added rows are
    ''' inserted, Modified rows are updated by PrimaryColumn, Deleted rows are removed through
    ''' DeleteItem, and other rows are skipped. Columns lists the fields written, each of which must
    ''' exist in the table under its column name. New identities are written back into each inserted
    ''' row's Serial, and RowState is left as it is. Without DBTrans, all rows commit or roll back
    ''' together and False reports failure; with a caller's transaction, failures are thrown.
    ''' </summary>
    Public Overloads Function UpdateDataTable(ByRef Tablex As System.Data.DataTable, Columns As List(Of EnumColumns), PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim ReturnResult As Boolean
        Dim InsertComStr As New StringBuilder("Insert Into RouteClients (")
        Dim UpdateComStr As New StringBuilder("Update RouteClients set ")
        Dim ParametersStr As New StringBuilder()
        For Each Col As EnumColumns In Columns
            InsertComStr.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If ParametersStr.Length <> 0 Then ParametersStr.Append(",")
            ParametersStr.Append("@").Append(GetColumnName(Col))
            UpdateComStr.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertComStr.Remove(InsertComStr.Length - 1, 1)
        ' Example: Columns {Client, Route} gives "Insert Into RouteClients ([Client],[Route])
        ' values (@Client,@Route); set @newcode=@@identity".
        InsertComStr.Append(") values (").Append(ParametersStr.ToString()).Append("); set @newcode=@@identity")
        ParametersStr = Nothing
        UpdateComStr.Remove(UpdateComStr.Length - 1, 1)
        ' With PrimaryColumn Serial, the same columns give "Update RouteClients set
        ' Client=@Client,Route=@Route where Serial=@Serial".
        UpdateComStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim _Connection As SqlConnection = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Connection = New SqlConnection(ConStr)
        Else
            _Connection = DBTrans.Connection
            InTrans = True
        End If
        Using _Command As New SqlCommand("", _Connection)
            Try
                If Not InTrans Then
                    _Connection.Open()
                    DBTrans = _Connection.BeginTransaction
                End If
                ' Both paths have a transaction at this point, so every insert, update and delete
                ' in the loop shares it.
                _Command.Transaction = DBTrans
                For Each Row As System.Data.DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                _Command.CommandText = InsertComStr.ToString
                            Else
                                _Command.CommandText = UpdateComStr.ToString
                            End If
                            With _Command.Parameters
                                ' Parameters are rebuilt for each row because inserts and updates
                                ' need a different extra parameter: @newcode for an insert, the
                                ' primary key for an update.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" + GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" + GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            _Command.ExecuteNonQuery()
                            ' Serial is written back even when it is not in Columns, so the table
                            ' must contain a Serial column.
                            If Row.RowState = DataRowState.Added Then Row(GetColumnName(EnumColumns.Serial)) = _Command.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row only has its Original version readable. DeleteItem
                            ' takes a serial, so the row's own Serial is passed, whatever
                            ' PrimaryColumn is. It throws inside the transaction on failure, which
                            ' rolls back the whole batch.
                            Me.DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not InTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    _Connection.Close()
                End If
                ReturnResult = True
            Catch ex As Exception
                LogError(ex, " ::RouteClients.UpdateDataTable")
                ReturnResult = False
                ' With a caller's transaction, the exception goes up without a rollback here;
                ' without one, this method rolls back the transaction it opened.
                If InTrans Then Throw New System.Exception()
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                _Connection.Dispose()
            End Try
        End Using
        Return ReturnResult
    End Function

    ''' <summary>
    ''' Runs GetDataTable with no transaction and no random ordering, then turns each row of the
    ''' first table into a RouteClientInfo, copying only the columns listed in Cols; unlisted fields
    ''' and null values keep their defaults. If the query failed, the empty DataSet has no
    ''' Tables(0), so that access throws and the method returns Nothing instead of a list. The
    ''' RowNumber column and count table from paging are ignored, and the cache is untouched.
    ''' </summary>
    Public Overloads Function GetListDataObj(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of RouteClientInfo)
        Dim ReturnResult As New List(Of RouteClientInfo)
        Try
            Dim TmpObj As RouteClientInfo
            For Each _Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                TmpObj = New RouteClientInfo()
                For Each Col As EnumColumns In Cols
                    ' Each listed column is copied into the field of the same name.
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Serial = _Row(GetColumnName(Col))
                        Case EnumColumns.Client
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Client = _Row(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Scode = _Row(GetColumnName(Col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Remarks = _Row(GetColumnName(Col))
                        Case EnumColumns.Route
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Route = _Row(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(_Row(GetColumnName(Col))) Then TmpObj.Servernow = _Row(GetColumnName(Col))
                    End Select
                Next
                ReturnResult.Add(TmpObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: RouteClients.GetListDataObj")
            ReturnResult = Nothing
        End Try
        Return ReturnResult
    End Function

    ''' <summary>
    ''' Builds a RouteClientInfo from the given values without touching the database or the cache.
    ''' </summary>
    Public Overloads Function GetObject(Serial As Integer, Client As Integer, Scode As Integer, Remarks As String, Route As Integer, Servernow As Date) As RouteClientInfo
        Dim ReturnObj As New RouteClientInfo()
        With ReturnObj
            .Serial = Serial
            .Client = Client
            .Scode = Scode
            .Remarks = Remarks
            .Route = Route
            .Servernow = Servernow
        End With
        Return ReturnObj
    End Function


    ''' <summary>
    ''' Default property. Like the other column properties, the getter returns the cached
    ''' DataObj when it holds the Serial passed. Otherwise it loads Serial, and that load fills
    ''' the cache.
    ''' </summary>
    Default Public Property [Client](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Example: after Client(5) loads serial 5, Scode(5) is answered from the cache with no
            ' query, while Client(6) calls LoadItem(6), which replaces the cache.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Client
            Else
                ' LoadItem's default UpdateInternalObj refills the cache. Its result, which is
                ' Nothing on a failed read and an object with Serial 0 when no row matches, goes
                ' through CheckLoaded with the requested serial.
                Return CheckLoaded(LoadItem(Serial), Serial).Client
            End If
        End Get
        Set(ByVal Value As Integer)
            ' With UpdateDB False, the database is skipped and only the cache can change.
            If UpdateDB Then
                Dim UpdCommand As New StringBuilder("Update RouteClients set ")
                Dim ColName As String = GetColumnName(EnumColumns.Client)
                ' Example: Serial 5 gives "Update RouteClients set [Client]=@Client where
                ' Serial=5"; the new value is bound as @Client, and the integer serial is written
                ' into the text.
                UpdCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Connection As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                ' DBTrans is ByVal here, so unlike the batch methods the setter never creates a
                ' transaction; without one it uses its own short-lived connection.
                If IsNothing(DBTrans) Then
                    _Connection = New SqlConnection(ConStr)
                Else
                    _Connection = DBTrans.Connection
                    InTrans = True
                End If
                Using _Command As New SqlCommand(UpdCommand.ToString(), _Connection)
                    UpdCommand = Nothing
                    _Command.Parameters.AddWithValue("@" + ColName, Value)
                    Try
                        If InTrans Then
                            _Command.Transaction = DBTrans
                        Else
                            _Connection.Open()
                        End If
                        _Command.ExecuteNonQuery()
                        If Not InTrans Then _Connection.Close()
                    Catch ex As Exception
                        ' Outside a transaction a failed write is logged and then thrown, so the
                        ' cached field below is not set either.
                        If InTrans Then Throw New System.Exception(ex.Message, ex)
                        LogError(ex, " ::RouteClients.Client")
                        Throw New System.Exception(ex.Message, ex)
                    Finally
                        If Not InTrans Then _Connection.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cache holding this Serial takes the value; otherwise the next getter
                ' loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Client = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same get and set pattern as Client, on the Scode column. The getter shares the one-record
    ''' cache, so reading it for a new serial replaces what Client and the other properties see.
    ''' </summary>
    Public Property [Scode](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim UpdCommand As New StringBuilder("Update RouteClients set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                UpdCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Connection As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _Connection = New SqlConnection(ConStr)
                Else
                    _Connection = DBTrans.Connection
                    InTrans = True
                End If
                Using _Command As New SqlCommand(UpdCommand.ToString(), _Connection)
                    UpdCommand = Nothing
                    _Command.Parameters.AddWithValue("@" + ColName, Value)
                    Try
                        If InTrans Then
                            _Command.Transaction = DBTrans
                        Else
                            _Connection.Open()
                        End If
                        _Command.ExecuteNonQuery()
                        If Not InTrans Then _Connection.Close()
                    Catch ex As Exception
                        ' Inside a transaction, the error is thrown without logging, with the
                        ' original as the inner exception.
                        If InTrans Then Throw New System.Exception(ex.Message, ex)
                        LogError(ex, " ::RouteClients.Scode")
                        Throw New System.Exception(ex.Message, ex)
                    Finally
                        If Not InTrans Then _Connection.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern on Remarks; the text is bound as a parameter rather than written into the SQL.
    ''' </summary>
    Public Property [Remarks](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                ' A null Remarks column leaves the loaded value as the empty string
                ' RouteClientInfo starts with.
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim UpdCommand As New StringBuilder("Update RouteClients set ")
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                UpdCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Connection As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _Connection = New SqlConnection(ConStr)
                Else
                    _Connection = DBTrans.Connection
                    InTrans = True
                End If
                Using _Command As New SqlCommand(UpdCommand.ToString(), _Connection)
                    UpdCommand = Nothing
                    _Command.Parameters.AddWithValue("@" + ColName, Value)
                    Try
                        If InTrans Then
                            _Command.Transaction = DBTrans
                        Else
                            _Connection.Open()
                        End If
                        _Command.ExecuteNonQuery()
                        If Not InTrans Then _Connection.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New System.Exception(ex.Message, ex)
                        LogError(ex, " ::RouteClients.Remarks")
                        Throw New System.Exception(ex.Message, ex)
                    Finally
                        If Not InTrans Then _Connection.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern on the Route column.
    ''' </summary>
    Public Property [Route](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Route
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Route
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim UpdCommand As New StringBuilder("Update RouteClients set ")
                Dim ColName As String = GetColumnName(EnumColumns.Route)
                UpdCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Connection As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _Connection = New SqlConnection(ConStr)
                Else
                    _Connection = DBTrans.Connection
                    InTrans = True
                End If
                Using _Command As New SqlCommand(UpdCommand.ToString(), _Connection)
                    UpdCommand = Nothing
                    _Command.Parameters.AddWithValue("@" + ColName, Value)
                    Try
                        If InTrans Then
                            _Command.Transaction = DBTrans
                        Else
                            _Connection.Open()
                        End If
                        _Command.ExecuteNonQuery()
                        If Not InTrans Then _Connection.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New System.Exception(ex.Message, ex)
                        LogError(ex, " ::RouteClients.Route")
                        Throw New System.Exception(ex.Message, ex)
                    Finally
                        If Not InTrans Then _Connection.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Route = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern on the Servernow date column; a null column read through LoadItem comes back as
    ''' the default Date.
    ''' </summary>
    Public Property [Servernow](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal Value As Date)
            If UpdateDB Then
                Dim UpdCommand As New StringBuilder("Update RouteClients set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                UpdCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Connection As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _Connection = New SqlConnection(ConStr)
                Else
                    _Connection = DBTrans.Connection
                    InTrans = True
                End If
                Using _Command As New SqlCommand(UpdCommand.ToString(), _Connection)
                    UpdCommand = Nothing
                    _Command.Parameters.AddWithValue("@" + ColName, Value)
                    Try
                        If InTrans Then
                            _Command.Transaction = DBTrans
                        Else
                            _Connection.Open()
                        End If
                        _Command.ExecuteNonQuery()
                        If Not InTrans Then _Connection.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New System.Exception(ex.Message, ex)
                        LogError(ex, " ::RouteClients.Servernow")
                        Throw New System.Exception(ex.Message, ex)
                    Finally
                        If Not InTrans Then _Connection.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each column enum to the SQL column name used in every query, parameter name and
    ''' DataTable lookup in this class; for the named members the text equals the enum name.
    ''' NoColumnName gives no text. Any undefined value falls to Col.ToString(), which for an
    ''' integer outside the enum gives its digits, for example 9.
    ''' </summary>
    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Client
                Return "Client"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Route
                Return "Route"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString()
        End Select
    End Function

    ''' <summary>
    ''' Returns " order by [Col] desc,..." for the given columns, or no text when there are none.
    ''' RandomResults adds newid() as the last sort key, or as the only one. Example: Route
    ''' descending then Client, with RandomResults, gives " order by [Route] desc,[Client],newid()".
    ''' </summary>
    Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional RandomResults As Boolean = False) As String
        Dim ReturnValue As New StringBuilder()
        With ReturnValue
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                ' Drops the trailing comma after the last sort column.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If ReturnValue.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return ReturnValue.ToString()
    End Function

    ''' <summary>
    ''' Turns the filter list into SQL text that follows "where Serial&lt;&gt;0", binding text and
    ''' generic values as numbered parameters in PList. Each filter writes, in order: its and or or,
    ''' an optional open bracket, the column, the operator and value, then an optional close
    ''' bracket, so the caller must balance brackets across the list. A disabled RangeValues filter
    ''' is skipped entirely, joining word included. Nothing or an empty list yields no text.
    ''' </summary>
    Private Function Getfilters(Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String

        Dim ReturnValue As New StringBuilder()
        If Not IsNothing(Filters) Then
            With ReturnValue
                Dim ContinueCreateing As Boolean = True
                For Each Filter As Criteria In Filters
                    ContinueCreateing = True
                    ' Only a RangeInfo with Enable False suppresses a filter; a Nothing KeyValue
                    ' leaves it on.
                    If Filter.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Filter.KeyValue) Then
                            ContinueCreateing = CType(Filter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If ContinueCreateing Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case Else
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                            Case Else
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' Contains wraps the column and value as operator(column, value),
                                ' with the operator text coming from GetOperation.
                                .Append(GetOperation(Filter.Operation)).Append("(")
                            Case Else
                        End Select
                        Select Case Filter.ColName
                            ' NoColumnName writes no column text, while the operator and value are
                            ' still written.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator between the column and the value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' Txt parameters get numbered names, like the other
                                        ' values, so two Txt filters on one column do not
                                        ' add a duplicate name.
                                        .Append(AddFilterParameter(GetSearchQuery(Filter.KeyValue.ToString(), Filter.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Filter.KeyValue.ToString(), PList))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' Integer lists are written into the SQL text by
                                ' GetSerialsStrFromList rather than bound.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Int values are written as literal digits after CInt, for example
                                ' 5; a KeyValue that CInt cannot convert throws here.
                                .Append(CInt(Filter.KeyValue))
                            Case EnumDataType.RangeValues
                                If ContinueCreateing Then
                                    Dim Range As RangeInfo = CType(Filter.KeyValue, RangeInfo)
                                    ' A range binds two consecutive parameters joined by And, for
                                    ' example "@FilterValue0 And @FilterValue1" when it holds the
                                    ' first bound values.
                                    ReturnValue.Append(AddFilterParameter(Range.FromValue, PList)).Append(" And ").Append(AddFilterParameter(Range.ToValue, PList))
                                    Range = Nothing
                                End If
                            Case EnumDataType.No_DATA ' does not take any values
                            Case Else
                                ' All other data types bind KeyValue as it is.
                                .Append(AddFilterParameter(Filter.KeyValue, PList))
                        End Select

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                            Case Else
                        End Select

                    End If
                Next
            End With
        End If
        Return ReturnValue.ToString()
    End Function

    Private Function AddFilterParameter(Value As Object, PList As List(Of SqlParameter)) As String
        Dim Name As String = "@FilterValue" & PList.Count
        Dim Param As New SqlParameter()
        Param.ParameterName = Name
        Param.Value = If(Value, DBNull.Value)
        PList.Add(Param)
        Return Name
    End Function

    ''' <summary>
    ''' Rewrites free text into a contains search condition: words are joined by And or Or according
    ''' to ContainsType, while words inside a double-quoted phrase are joined by near. Example with
    ''' And_: red "big dog" cat becomes red And "big near dog" And cat. An empty or all-space string
    ''' gives no text.
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ContainsType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_) As String
        Dim I As Integer
        Dim ReturnValue As New StringBuilder()
        ' Split is on spaces, and the empty words that repeated, leading or trailing spaces
        ' would leave are dropped.
        Dim StrArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        I = 0
        Dim PhraseSearch As Boolean = False
        With ReturnValue
            For Each Txt As String In StrArr
                If I <> 0 Then
                    If PhraseSearch Then
                        ' No near is added next to a word that is a lone quote mark; for example,
                        ' " big " yields "big".
                        If (StrArr(I - 1) <> """") And (StrArr(I) <> """") Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            ' Any other ContainsType puts nothing between words, so red car
                            ' becomes redcar.
                            Case Else

                        End Select
                    End If
                End If
                ' A word holding an odd number of double quotes toggles phrase mode, opening or
                ' closing a phrase.
                If (StrArr(I).Length - StrArr(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If PhraseSearch Then
                        PhraseSearch = False
                    Else
                        PhraseSearch = True
                    End If
                End If
                ReturnValue.Append(StrArr(I))
                I += 1
            Next
        End With
        Return ReturnValue.ToString()
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits, ignoring case and matching
    ''' only whole words, then collapses runs of whitespace and trims. Example: "The route to 5
    ''' Main" becomes "route Main".
    ''' </summary>
    Public Function StripNoiseWords(s As String) As String
        Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim noiseRemoved As String = System.Text.RegularExpressions.Regex.Replace(s, noisewords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        noiseRemoved = System.Text.RegularExpressions.Regex.Replace(noiseRemoved, "\s+", " ")
        Return noiseRemoved.Trim()
    End Function

#Region " IDisposable Support "

    ' IDisposable
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Only clears the DataObj cache, since no connection outlives a call in this class.
    ''' disposedValue makes repeated calls do nothing further.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

    ''' <summary>
    ''' Plain record for one row. Remarks starts as an empty string, so rows read by LoadItem or
    ''' GetListDataObj with null or unselected remarks never return Nothing there.
    ''' </summary>
    Public Class RouteClientInfo
        Public Serial As Integer
        Public Client As Integer
        Public Scode As Integer
        Public Remarks As String = ""
        Public Route As Integer
        Public Servernow As Date
    End Class

    ''' <summary>
    ''' One filter condition for Getfilters: the column, how KeyValue is written (DataType), the
    ''' operator, the joining word and the bracket position. ContainsType matters only for Txt
    ''' filters that use the Contains operation.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        ''' <summary>
        ''' KeyValue starts as a bare Object, so it must be set for any DataType other than No_DATA.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation = Nothing
        Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
        Public Position As SoftexDAO.EnumConditionPosition = Nothing
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        Sub New()
        End Sub

        ''' <summary>
        ''' By default the filter joins with And_, uses no brackets, and ANDs the words of a
        ''' Contains search.
        ''' </summary>
        Sub New(Column As EnumColumns, DataType_ As SoftexDAO.EnumDataType, Value As Object, Operation_ As SoftexDAO.EnumOperation, Optional CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY key for GetSortQuery; IsDesc adds desc.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' GetColumnName turns each of these into its column name; NoColumnName stands for no column in
    ''' a filter.
    ''' </summary>
    Public Enum EnumColumns As Integer
        Serial = 0
        Client = 1
        Scode = 2
        Remarks = 3
        Route = 4
        Servernow = 5
        NoColumnName = 6
    End Enum

    ''' <summary>
    ''' Error_ is 0, so it is also the value of an unset result.
    ''' </summary>
    Public Enum EnumDeleteRouteClient As Integer
        Error_ = 0
        Success = 1
    End Enum

End Class
