' Reads and writes rows of the Ctypes table in SQL Server through ADO.NET, and keeps one record
' cached for the indexed property getters. LoadItem and the property getters fetch a single record
' by Serial, SaveData and DeleteItem call stored procedures, and GetDataTable builds a dynamic
' select from column, filter, sort, group and paging options that GetListDataObj, DeleteSomeItems
' and callers reuse. Each write method either opens its own connection or joins a caller's
' SqlTransaction. When it joins one, it never opens, commits or closes anything, and DeleteItem,
' DeleteSomeItems, UpdateDataTable and the property setters rethrow failures instead of returning
' a code. GetColumnName is the one map from EnumColumns to column names that the query builders
' use.
Imports System.Text


''' <summary>
''' Data-access object for the Ctypes table, with ConStr and LogError coming from the SoftexDAO
''' base. Each instance has its own DataObj cache, so two instances can hold different values for
''' one Serial.
''' </summary>
Public Class Ctypes_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Holds the cached record that the indexed property getters read. The getters return its
    ''' values for the Serial it holds, and load any other Serial.
    ''' </summary>
    Private DataObj As ctypeInfo = Nothing

    ''' <summary>
    ''' One Ctypes row in memory. A field that a query doesn't read, or that comes back as DBNull,
    ''' keeps these defaults: empty strings, 0, and Date's default value.
    ''' </summary>
    Public Class ctypeInfo
        Public Name As String = ""
        Public Serial As Integer
        Public Treecode As String = ""
        Public Scode As Integer
        Public Servernow As Date
        Public Parent As Integer


    End Class


    ''' <summary>
    ''' Passes both arguments to the base and opens nothing. Each method opens its own connection
    ''' from ConStr when no transaction is given.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads the row whose Serial matches into a new ctypeInfo. When no row matches, the object
    ''' keeps all its defaults, Serial included, so it carries Serial 0. When the read throws, the
    ''' error is logged and Nothing is returned. Either result replaces DataObj when
    ''' UpdateInternalObj is True, which is how the property getters fill the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ctypeInfo
        Dim Obj As New ctypeInfo
        Using Conn As New SqlClient.SqlConnection(ConStr)
            ' The column name is built into the text, while the Serial value goes as a parameter.
            Using cmd As New SqlClient.SqlCommand("select * from [Ctypes] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Conn.Open()
                    Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader
                    ' Only the first row read is used, and any further row with the same Serial is
                    ' ignored.
                    Dim hasrows As Boolean = reader.Read
                    If hasrows Then

                        ' Serial is taken from the argument rather than from the reader, and only
                        ' once a row has been found.
                        Obj.Serial = Serial
                        ' Each column is checked for DBNull before the cast, since casting
                        ' DBNull.Value to String, Integer or Date throws and would send the whole
                        ' load to the Catch.
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Name))) Then
                            Obj.Name = CType(reader(GetColumnName(EnumColumns.Name)), String)
                        End If

                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Treecode))) Then
                            Obj.Treecode = CType(reader(GetColumnName(EnumColumns.Treecode)), String)
                        End If

                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Scode))) Then
                            Obj.Scode = CType(reader(GetColumnName(EnumColumns.Scode)), Integer)
                        End If

                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Servernow))) Then
                            Obj.Servernow = CType(reader(GetColumnName(EnumColumns.Servernow)), Date)
                        End If

                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Parent))) Then
                            Obj.Parent = CType(reader(GetColumnName(EnumColumns.Parent)), Integer)
                        End If


                    End If
                    reader.Close()
                    reader = Nothing
                    Conn.Close()
                Catch ex As Exception
                    LogError(ex, " :: Ctypes.LoadItem")
                    Obj = Nothing
                End Try
            End Using
        End Using
        ' This runs after the Using blocks, so a failed load also replaces the cache, with Nothing
        ' or a row-less object. A later getter call for that Serial then misses the cache and
        ' loads again.
        If UpdateInternalObj Then DataObj = Obj
        Return Obj
    End Function


    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Treecode As String, ByVal Scode As Integer, ByVal Parent As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        ' With no transaction the method owns a fresh connection. With one, it borrows
        ' DBTrans.Connection, which is already open because the transaction exists, and leaves
        ' closing and disposal to the caller.
        If IsNothing(DBTrans) Then
            conn = New SqlClient.SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            ExternalTrans = True
        End If
        ' Each parameter is named "@" plus its column name, so the procedure's parameter names
        ' must match GetColumnName.
        Using cmd As New SqlClient.SqlCommand("Addctype", conn)
            cmd.CommandType = CommandType.StoredProcedure

            With cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Treecode), Treecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Parent), Parent)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

            End With
            ' A command on a connection with an active transaction has to be enlisted in it, so
            ' Transaction is set only in the borrowed case.
            If ExternalTrans Then cmd.Transaction = DBTrans
            Try
                If Not ExternalTrans Then conn.Open()
                cmd.ExecuteNonQuery()
                ' @newcode is read only when Serial is 0, so an update keeps the caller's Serial
                ' whatever the procedure puts in the output.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If Not ExternalTrans Then conn.Close()
                Res.Finish(Serial, Result.Success, "")
            Catch ex As SqlClient.SqlException
                LogError(ex, " ::Ctypes.SaveData")
                ' 2601 is SQL Server's duplicate-key error on a unique index and is reported as
                ' SavedBefore. Other SQL errors and non-SQL errors report Error_, both with key 0.
                ' Unlike DeleteItem, nothing is rethrown under a caller's transaction, so such a
                ' caller has to check the result itself.
                If ex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Ctypes.SaveData")

                Res.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed, and a borrowed one stays with its
                ' transaction.
                If Not ExternalTrans Then conn.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Error_ is the first member and so the default value, which DeleteItem relies on when it
    ''' returns without setting Result.
    ''' </summary>
    Public Enum EnumDeleteCtype
        Error_
        Success
    End Enum

    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteCtype
        Dim Result As EnumDeleteCtype

        Dim conn As SqlClient.SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlClient.SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            ExternalTrans = True
        End If
        Using cmd As New SqlClient.SqlCommand("Deletectype", conn)
            cmd.CommandType = CommandType.StoredProcedure

            With cmd.Parameters
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)


            End With
            Try
                ' Opening happens only for an owned connection, since a borrowed one is already
                ' open under its transaction.
                If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                cmd.ExecuteNonQuery()
                If Not ExternalTrans Then conn.Close()
                ' The output value was stored in the parameter by ExecuteNonQuery, so it can still
                ' be read after the connection is closed.
                Dim res As String = cmd.Parameters("@errtxt").Value.ToString
                If res = "1" Then
                    Result = EnumDeleteCtype.Success
                    ' Exit Try leaves the block but still runs Finally, so an owned connection is
                    ' disposed on success as well.
                    Exit Try
                ElseIf ExternalTrans Then
                    ' This throw is caught just below, logged, and replaced by another plain
                    ' exception.
                    Throw New Exception
                End If

            Catch ex2 As Exception
                LogError(ex2, " ::Ctypes.DeleteItem")
                If ExternalTrans Then
                    ' The new exception carries no message or inner exception, so the detail
                    ' exists only in the log.
                    Throw New Exception
                Else
                    Result = EnumDeleteCtype.Error_
                End If
            Finally
                If Not ExternalTrans Then conn.Dispose()
            End Try
        End Using


        Return Result
    End Function

    ''' <summary>
    ''' Deletes each listed Serial in one transaction, so either all go or none do. With no DBTrans
    ''' it opens a connection, starts its own transaction and passes it to DeleteItem, so any failed
    ''' delete throws, then commits after the last one. An empty list therefore commits an empty
    ''' transaction and returns True. With a caller's transaction any failure is rethrown, and the
    ''' commit or rollback is left to that caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim Serial As Integer
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlClient.SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            ExternalTrans = True
        End If

        Try
            If Not ExternalTrans Then
                conn.Open()
                ' DBTrans is ByRef, so a caller that passed a variable holding Nothing holds this
                ' transaction during the call. It is set back to Nothing once committed or rolled
                ' back.
                DBTrans = conn.BeginTransaction
            End If

            ' The loop stops at the first failure. Rows already deleted in this transaction are
            ' undone by the rollback below, or by the caller's.
            For Each Serial In Serials
                If Not DeleteItem(Serial, DBTrans) = EnumDeleteCtype.Success Then
                    Throw New Exception
                End If

            Next
            If Not ExternalTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                conn.Close()
            End If
            Result = True
        Catch ex As Exception
            LogError(ex, " ::Ctypes.DeleteSomeItems")
            Result = False
            If ExternalTrans Then
                Throw New Exception
            Else
                ' DBTrans can still be Nothing here when Open or BeginTransaction itself failed,
                ' hence the check before Rollback.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                conn.Dispose()
            End If

        End Try
        Return Result
    End Function

    'for deleting given the where condition
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Selects only the Serial column through GetDataTable with the same filters and
        ' transaction, then hands the list to the Serial overload, which deletes all of them in
        ' one transaction.
        Dim Result As Boolean = False
        Dim Columns As New List(Of EnumColumns)
        Columns.Add(EnumColumns.Serial)
        Dim SerialsToDelete As New List(Of Integer)
        Dim dr As DataRow
        Dim Ds As DataSet = GetDataTable(Columns, Filters, , , , , , DBTrans)
        ' Without a transaction, GetDataTable returns a DataSet with no tables when its query
        ' failed, and that is reported here as False. A filter that matches nothing gives an empty
        ' list, for which the other overload returns True.
        If Ds.Tables.Count = 0 Then Return False
        For Each dr In Ds.Tables(0).Rows
            SerialsToDelete.Add(CType(dr.Item(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        If DeleteSomeItems(SerialsToDelete, DBTrans) Then Result = True

        Return Result
    End Function


    ''' <summary>
    ''' Builds one select over Ctypes from the requested columns, filters, grouping, sort and
    ''' paging, runs it, and returns the result tables renamed d0, d1 and so on. Without paging the
    ''' SQL is a plain select with an optional top and order by. With paging it becomes a CTE named
    ''' tbl that numbers rows with Row_number and selects the requested RowNumber window. A second
    ''' statement then counts all rows, so the DataSet holds the page in d0 and a RowsCount total in
    ''' d1.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim sqlquery As New StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        Dim Paging As Boolean = False
        ' Paging needs both a RangeInfo and Enable set, so a disabled range gives the plain query.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then Paging = True
        With sqlquery
            If Paging Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' top is added here only in the plain form. With paging it goes on the outer
                ' select, so it limits the page rather than the numbered set.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            For Each Col As EnumColumns In Cols
                ' Every column is followed by a comma. With paging the Row_number expression
                ' follows it, and otherwise the last comma is removed below.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If Paging Then
                .Append("Row_number() over ( order by ")
                Dim HasOrder As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", and that prefix is
                        ' cut so only the column list goes inside over(...). With RandomResults,
                        ' newid() comes last in that list.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        HasOrder = False
                    End If
                Else
                    HasOrder = False
                End If
                If HasOrder = False Then
                    ' This searches the enum names for Serial rather than the requested columns.
                    ' EnumColumns contains Serial, so the fallback orders by serial, even when
                    ' Serial isn't in Cols. The Cols(0) branch is reached only when a group by
                    ' leaves serial out.
                    Dim Names() As String = System.Enum.GetNames(GetType(EnumColumns))
                    Dim i As Integer
                    For i = 0 To Names.Length - 1
                        If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasOrder = True
                            Exit For
                        End If
                    Next
                    If HasOrder = False Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Plain form: this drops the trailing comma, so "select  top 10 Name,Serial,"
                ' becomes "select  top 10 Name,Serial".
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 always heads the where clause, so rows with Serial 0 are never returned.
            ' Every filter is appended after it with its own and/or connector.
            .Append(" From [ctypes] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next

                .Remove(.Length - 1, 1)
            End If
            If Paging = False Then
                ' With no sort columns and no RandomResults this appends nothing, leaving the row
                ' order to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))

            Else
                .Append(")select ")
                ' tmp holds everything from "with tbl as (" up to ")select ", so the count
                ' statement below repeats the same CTE with the same parameters.
                Dim tmp As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' For FromValue 11, ToValue 20 and ResultsCount 0, the tail reads ")select  * from
                ' tbl where RowNumber between 11 and 20 order by RowNumber;with tbl as (...)select
                ' count(*) as RowsCount from tbl". The bounds are appended as text, not as
                ' parameters.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue).Append(" order by RowNumber").Append(";").Append(tmp).Append(" count(*) as RowsCount from tbl")
            End If

        End With
        Dim ds As New DataSet("D")
        Dim conn As SqlClient.SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            ' An owned connection is left closed, because SqlDataAdapter.Fill opens a closed
            ' connection itself and closes it again.
            conn = New SqlClient.SqlConnection(ConStr)

        Else
            conn = DBTrans.Connection
        End If

        Using cmd As New SqlClient.SqlCommand(sqlquery.ToString, conn)
            sqlquery = Nothing
            ' An SqlParameter can belong to only one collection at a time, and these were created
            ' fresh in Getfilters for this command alone.
            If PList.Count > 0 Then
                For Each p As SqlClient.SqlParameter In PList
                    cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New SqlClient.SqlDataAdapter(cmd)
                Try
                    da.Fill(ds)
                    Dim i As Integer
                    For i = 0 To ds.Tables.Count - 1
                        ' Tables are renamed in the order the statements return them, so with
                        ' paging d0 is the page and d1 the count.
                        ds.Tables(i).TableName = "d" & i
                    Next


                Catch ex As Exception
                    LogError(ex, " ::Ctypes.GetDataTable")
                    ' Without a transaction the error is only logged, and the DataSet is returned
                    ' as Fill left it, possibly with no tables. Within a transaction it is
                    ' rethrown with the original exception's full text as its message.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)

                End Try

            End Using
        End Using
        Return ds
    End Function

    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Insert As New StringBuilder("Insert Into Ctypes (")
        Dim Insert2 As New StringBuilder
        Dim Update As New StringBuilder("Update Ctypes set ")
        Dim Update2 As New StringBuilder
        Dim Result As Boolean
        For Each col As EnumColumns In Columns
            Insert.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If Insert2.Length <> 0 Then Insert2.Append(",")
            Insert2.Append("@").Append(GetColumnName(col))
            Update.Append(GetColumnName(col)).Append("=").Append("@").Append(GetColumnName(col)).Append(",")
        Next
        Insert.Remove(Insert.Length - 1, 1)
        ' For Columns {Name, Parent} and PrimaryColumn Serial, this yields "Insert Into Ctypes
        ' ([Name],[Parent]) values (@Name,@Parent); set @newcode=@@identity". The update becomes
        ' "Update Ctypes set Name=@Name,Parent=@Parent where Serial=@Serial".
        Insert.Append(") values (").Append(Insert2.ToString).Append("); set @newcode=@@identity")
        Insert2 = Nothing
        Update.Remove(Update.Length - 1, 1)
        Update.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))
        Dim conn As SqlClient.SqlConnection = Nothing
        Dim ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlClient.SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            ExternalTrans = True
        End If

        ' One command is reused for every row, and its text and parameters are replaced for each
        ' row.
        Using cmd As New SqlClient.SqlCommand("", conn)
            Try
                If Not ExternalTrans Then
                    conn.Open()
                    ' In the owned case the connection and transaction start here. Because DBTrans
                    ' is ByRef, the caller can see the transaction until it is committed or rolled
                    ' back and set to Nothing.
                    DBTrans = conn.BeginTransaction
                End If
                cmd.Transaction = DBTrans
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                cmd.CommandText = Insert.ToString
                            Else
                                cmd.CommandText = Update.ToString
                            End If
                            With cmd.Parameters
                                ' Parameters are cleared first because the previous row may have
                                ' used the other statement, with @newcode or the primary-key
                                ' parameter.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(col), dr.Item(GetColumnName(col)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr.Item(GetColumnName(PrimaryColumn)))
                                End If

                            End With
                            cmd.ExecuteNonQuery()
                            ' Nothing here accepts the row's changes, so its RowState is still
                            ' Added. @@identity is the last identity value created on this
                            ' connection, and it is read back through the output parameter into
                            ' the row's Serial column.
                            If dr.RowState = DataRowState.Added Then dr.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value

                        Case DataRowState.Deleted

                            ' A deleted row's current values can't be read, so its Serial comes from
                            ' its Original version. DeleteItem runs inside this transaction and
                            ' throws on failure, which rolls back the whole table.
                            DeleteItem(CType(dr.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), Integer), DBTrans)
                    End Select

                Next
                If Not ExternalTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    conn.Close()
                End If

                Result = True
            Catch ex As Exception
                LogError(ex, " ::Ctypes.UpdateDataTable")
                Result = False
                ' Under a caller's transaction the failure is rethrown as a bare exception so the
                ' caller can roll back. Otherwise this method rolls back every row it wrote and
                ' returns False.
                If ExternalTrans Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    conn.Dispose()
                End If

            End Try
        End Using

        Return Result
    End Function

    ''' <summary>
    ''' Runs GetDataTable with RandomResults off and no transaction, then copies each row of the
    ''' first table into a ctypeInfo. Only the fields named in Cols are filled, and the rest keep
    ''' their defaults. With paging, only the page in d0 is read and the RowsCount table is ignored.
    ''' Any failure, including a failed query that leaves no table, is logged and yields Nothing
    ''' rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ctypeInfo)
        Dim Result As New List(Of ctypeInfo)
        Try
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim Obj As New ctypeInfo
                For Each col As EnumColumns In Cols
                    ' Each field is read by the name GetDataTable selected it under. NoColumnName
                    ' matches no Case and is skipped.
                    Select Case col

                        Case EnumColumns.Name
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Name = CType(dr.Item(GetColumnName(col)), String)
                            End If


                        Case EnumColumns.Serial
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Serial = CType(dr.Item(GetColumnName(col)), Integer)
                            End If


                        Case EnumColumns.Treecode
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Treecode = CType(dr.Item(GetColumnName(col)), String)
                            End If


                        Case EnumColumns.Scode
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Scode = CType(dr.Item(GetColumnName(col)), Integer)
                            End If


                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Servernow = CType(dr.Item(GetColumnName(col)), Date)
                            End If


                        Case EnumColumns.Parent
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                Obj.Parent = CType(dr.Item(GetColumnName(col)), Integer)
                            End If


                    End Select
                Next
                Result.Add(Obj)
            Next

        Catch ex As Exception
            LogError(ex, " :: Ctypes.GetListDataObj")
            Result = Nothing
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' GetColumnName maps each member to its column name. NoColumnName maps to an empty string and
    ''' lets a Criteria write its operator and value with no column before them.
    ''' </summary>
    Public Enum EnumColumns
        Name
        Serial
        Treecode
        Scode
        Servernow
        Parent
        NoColumnName
    End Enum


    ''' <summary>
    ''' One condition for Getfilters. DataType decides how KeyValue enters the SQL, ConditionType is
    ''' the connector placed before the condition, Position opens or closes a bracket, and
    ''' ContainsType joins the words of a Contains search.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The defaults give a condition joined with and, with no brackets, whose Contains words
        ''' are joined by And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One order-by key for GetSortQuery, where IsDesc adds desc after the column.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class


    ''' <summary>
    ''' Builds a ctypeInfo from the given values in memory only. It neither touches the database nor
    ''' changes DataObj.
    ''' </summary>
    Public Function [GetObject](ByVal Name As String, ByVal Serial As Integer, ByVal Treecode As String, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Parent As Integer) As ctypeInfo
        Dim Obj As New ctypeInfo
        With Obj
            .Name = Name
            .Serial = Serial
            .Treecode = Treecode
            .Scode = Scode
            .Servernow = Servernow
            .Parent = Parent
        End With
        Return Obj
    End Function

    ''' <summary>
    ''' As the Default property, Name lets a caller write dao(5) to read the name of Serial 5, or
    ''' dao(5) = "x" to write it. UpdateDB chooses whether the table is written, and
    ''' UpdateInternalObj whether the cache follows. A write with UpdateDB False only changes the
    ''' cached copy, and only when the cache holds that Serial. DBTrans is ByVal here, so the setter
    ''' never starts or ends a transaction.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String

        Get
            ' The cache is used only when it holds this Serial. Otherwise LoadItem reads and
            ' caches that record.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                ' LoadItem is called with its default UpdateInternalObj, so this read replaces the
                ' cache with the loaded record. That result goes through CheckLoaded before the
                ' field is read.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If


        End Get

        Set(ByVal value As String)
            ' The database is written before the cache. When the write fails, the throw leaves
            ' the cached value unchanged, with or without a caller's transaction; without one
            ' the failure is logged first.
            If UpdateDB Then
                Dim FieldName As String
                Dim SQLstr As New StringBuilder("Update Ctypes set ")
                FieldName = GetColumnName(EnumColumns.Name)
                ' For Serial 5 this builds "Update Ctypes set [Name]=@Name where Serial=5". The
                ' value goes as a parameter, and the Serial is an integer written into the text.
                SQLstr.Append("[").Append(FieldName).Append("]=").Append("@").Append(FieldName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlClient.SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlClient.SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, conn)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & FieldName, value)
                    Try
                        If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not ExternalTrans Then conn.Close()
                    Catch ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Ctypes.Name")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not ExternalTrans Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache changes only after a successful write, and only if it already holds
                ' this Serial. Setting a Serial that isn't cached never loads it.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Reads and writes Treecode the same way Name does: from the cache for a matching Serial, and
    ''' otherwise by loading the record, which replaces the cache.
    ''' </summary>
    Public Property Treecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Treecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Treecode
            End If


        End Get

        Set(ByVal value As String)
            If UpdateDB Then
                Dim FieldName As String
                Dim SQLstr As New StringBuilder("Update Ctypes set ")
                FieldName = GetColumnName(EnumColumns.Treecode)
                ' For Serial 5 this gives "Update Ctypes set [Treecode]=@Treecode where Serial=5".
                SQLstr.Append("[").Append(FieldName).Append("]=").Append("@").Append(FieldName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlClient.SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlClient.SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, conn)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & FieldName, value)
                    Try
                        If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not ExternalTrans Then conn.Close()
                    Catch ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The error is logged under this property's own name, so the log shows
                            ' which field failed.
                            LogError(ex, " ::Ctypes.Treecode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not ExternalTrans Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Treecode = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Integer column with the same cached read and single-column update as Name. A loaded record
    ''' whose Scode was DBNull reads as 0.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If


        End Get

        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim FieldName As String
                Dim SQLstr As New StringBuilder("Update Ctypes set ")
                FieldName = GetColumnName(EnumColumns.Scode)
                SQLstr.Append("[").Append(FieldName).Append("]=").Append("@").Append(FieldName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlClient.SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlClient.SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, conn)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & FieldName, value)
                    Try
                        If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not ExternalTrans Then conn.Close()
                    Catch ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Ctypes.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not ExternalTrans Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Date column handled like Name. A loaded record whose Servernow is DBNull reads as Date's
    ''' default value. SaveData never writes this column, so among this class's writes only this
    ''' setter and UpdateDataTable can set it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If


        End Get

        Set(ByVal value As Date)
            If UpdateDB Then
                Dim FieldName As String
                Dim SQLstr As New StringBuilder("Update Ctypes set ")
                FieldName = GetColumnName(EnumColumns.Servernow)
                SQLstr.Append("[").Append(FieldName).Append("]=").Append("@").Append(FieldName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlClient.SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlClient.SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, conn)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & FieldName, value)
                    Try
                        If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not ExternalTrans Then conn.Close()
                    Catch ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Ctypes.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not ExternalTrans Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Integer column handled like Name, where a DBNull Parent reads back as 0.
    ''' </summary>
    Public Property Parent(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer

        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Parent
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Parent
            End If


        End Get

        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim FieldName As String
                Dim SQLstr As New StringBuilder("Update Ctypes set ")
                FieldName = GetColumnName(EnumColumns.Parent)
                SQLstr.Append("[").Append(FieldName).Append("]=").Append("@").Append(FieldName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlClient.SqlConnection = Nothing
                Dim ExternalTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlClient.SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    ExternalTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, conn)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & FieldName, value)
                    Try
                        If ExternalTrans Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not ExternalTrans Then conn.Close()
                    Catch ex As Exception
                        If ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' As in the other setters, the log entry names the field, and the
                            ' caller still receives the exception.
                            LogError(ex, " ::Ctypes.Parent")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not ExternalTrans Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Parent = value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Maps a column to the name used in every query, parameter name and DataRow lookup in this
    ''' class. NoColumnName gives an empty string. A value outside the enum falls to Case Else and
    ''' returns its number as text, so 42 gives "42".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Treecode
                Return "Treecode"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Parent
                Return "Parent"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select

    End Function

    ''' <summary>
    ''' For {Name desc, Serial} this returns " order by [Name] desc,[Serial]", and RandomResults
    ''' then adds ",newid()". With no sort columns, RandomResults alone gives " order by newid() ",
    ''' and with neither the result is an empty string. A non-empty result always starts with "
    ''' order by ", which GetDataTable's paging branch relies on.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortQuery As New StringBuilder
        With SortQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each c As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(c.Column)).Append("]").Append(IIf(c.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)

            End If
            If RandomResults Then
                If SortQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SortQuery.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim filtersstr As New StringBuilder

        If Not IsNothing(Filters) Then
            With filtersstr
                Dim Add As Boolean = True
                For Each Crit As Criteria In Filters
                    Add = True
                    ' ignoring range values if disabled
                    If Crit.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Crit.KeyValue) Then Add = DirectCast(Crit.KeyValue, RangeInfo).Enable
                    If Add Then
                        Select Case Crit.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, so the condition attaches directly to
                            ' the text before it.
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Crit.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                ' Contains is written as a call, so its text is followed by
                                ' "(Name, @Name0)" once the column, separator, value and closer
                                ' below are added.
                                .Append(GetOperation(Crit.Operation)).Append("(")
                        End Select

                        Select Case Crit.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Crit.ColName))
                        End Select

                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Crit.Operation))
                        End Select

                        Select Case Crit.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(Crit.ColName) & PList.Count
                                Select Case Crit.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlClient.SqlParameter(PName, GetSearchQuery(Crit.KeyValue.ToString, Crit.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlClient.SqlParameter(PName, Crit.KeyValue.ToString))
                                End Select
                                .Append(PName)

                            Case EnumDataType.ListOfInteger
                                ' The list is written into the SQL text by GetSerialsStrFromList
                                ' rather than passed as parameters.
                                .Append(GetSerialsStrFromList(Crit.KeyValue))

                            Case EnumDataType.Int

                                ' Int values are written into the SQL text as numbers rather than
                                ' passed as parameters. A range's bounds go as two parameters,
                                ' "From And To", for example "@Serial0 And @Serial1".
                                .Append(CType(Crit.KeyValue, Integer))

                            Case EnumDataType.RangeValues
                                ' Add is always True here, because a disabled range was already
                                ' skipped above.
                                If Add Then
                                    With DirectCast(Crit.KeyValue, RangeInfo)
                                        Dim PName As String = "@" & GetColumnName(Crit.ColName) & PList.Count
                                        PList.Add(New SqlClient.SqlParameter(PName, .FromValue))
                                        filtersstr.Append(PName).Append(" And ")
                                        PName = "@" & GetColumnName(Crit.ColName) & PList.Count
                                        PList.Add(New SqlClient.SqlParameter(PName, .ToValue))
                                        filtersstr.Append(PName)
                                    End With
                                End If

                            ' No_DATA writes no value at all.
                            Case EnumDataType.No_DATA


                            Case Else
                                Dim ParamName As String = "@f" & PList.Count
                                ' Other data types get a generic "@f" parameter numbered by
                                ' PList.Count, and a KeyValue of Nothing is sent as DBNull.Value.
                                PList.Add(New SqlClient.SqlParameter(ParamName, If(Crit.KeyValue, DBNull.Value)))
                                .Append(ParamName)

                        End Select

                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Crit.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return filtersstr.ToString


    End Function

    ''' <summary>
    ''' Builds the search text for a Contains criterion from space-separated words. Outside quotes
    ''' the words are joined by And or Or as ContainsType asks, with nothing for any other value.
    ''' Inside a quoted phrase they are joined by near. For example, red "big car" with And_ gives
    ''' red And "big near car", and a word that is only a quote is not joined by near to its
    ''' neighbours.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SearchQuery As New StringBuilder
        Dim Strs() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        ' True while inside a quoted phrase, and it decides the joiner placed before the next
        ' word.
        Dim DoubleQoute As Boolean = False
        With SearchQuery
            While i < Strs.Length
                If i <> 0 Then
                    If DoubleQoute Then
                        If Not Strs(i - 1) = """" And Not Strs(i) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If

                ' A word with an odd number of quotes toggles phrase mode, so a quote opens a
                ' phrase and the next quote closes it.
                If (Strs(i).Length - Strs(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If DoubleQoute Then
                        DoubleQoute = False
                    Else
                        DoubleQoute = True
                    End If
                End If

                SearchQuery.Append(Strs(i))
                i += 1
            End While

        End With
        Return SearchQuery.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from s, ignoring case, then
    ''' collapses runs of whitespace to one space and trims. Each match takes an optional space on
    ''' each side and is replaced by one space, so "The car and a bike" becomes "car bike". The \b
    ''' anchors match whole words only, so "band" is left alone.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim p As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|" & _
                          "because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|" & _
                          "from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|" & _
                          "many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|" & _
                          "same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these| " & _
                          "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|" & _
                          "which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim str As String = System.Text.RegularExpressions.Regex.Replace(s, p, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        str = System.Text.RegularExpressions.Regex.Replace(str, "\s+", " ")
        Return str.Trim
    End Function
    ''' <summary>
    ''' Set by the first Dispose call, so later calls skip clearing the cache.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cached record is released, since no field of this class holds a connection.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
