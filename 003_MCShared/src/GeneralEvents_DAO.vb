' Reads and writes rows of the GeneralEvents table in SQL Server. LoadItem fills the DataObj
' cache, which the per-column indexed properties read from and patch after each one-column UPDATE.
' SaveData and DeleteItem call the AddGeneralEvent and DeleteGeneralEvent stored procedures.
' GetDataTable composes a dynamic SELECT from columns, Criteria, SortColumn, paging and grouping
' through Getfilters and GetSortQuery, and GetListDataObj and the filter-based DeleteSomeItems
' build on it. Every write takes an optional SqlTransaction: given one, it runs on that
' transaction's connection and leaves commit and rollback to the caller; without one it opens its
' own connection.
Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' An instance carries only the cached item between calls; the commands, readers and connections it
''' creates are local variables of each method.
''' </summary>
Public Class GeneralEvents_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "Operations on one Item - Based on Primary key [Serial]"
    ''' <summary>
    ''' The item last loaded by LoadItem; a property setter updates it only when it holds that
    ''' Serial. The property getters read their values from it.
    ''' </summary>
    Private DataObj As GeneralEventInfo = Nothing

    ''' <summary>
    ''' Hands the connection string and database name to the base constructor; the methods below
    ''' build their connections from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads one row by Serial into a new GeneralEventInfo. A missing row gives an object with
    ''' Serial 0 and default fields, while a database error is logged and gives Nothing. With
    ''' UpdateInternalObj True, whichever of these results is produced replaces DataObj, so the
    ''' property getters see it next.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As GeneralEventInfo

        ' Created up front so that a query returning no row still yields a default object rather
        ' than Nothing.
        Dim ret As New GeneralEventInfo
        Using cn As New SqlConnection(ConStr)
            ' The Serial value goes in as a parameter; only the column name is concatenated, and
            ' it comes from GetColumnName.
            Using cmd As New SqlCommand("select * from [GeneralEvents] where [" _
                                        & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    cn.Open()
                    Dim DR As SqlDataReader = cmd.ExecuteReader
                    ' Only the first row is read; any further rows would be ignored.
                    If DR.Read Then
                        ' Serial is copied only when a row exists, so a caller can test for Serial
                        ' = 0 to detect a miss, for any requested Serial other than 0.
                        ret.Serial = Serial
                        ' Each column is checked for DBNull first, so a NULL leaves the field at
                        ' its default; the value is assigned through an implicit conversion from
                        ' Object, and a value that does not convert throws into the Catch below.
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.EntityType))) _
                                Then ret.EntityType = DR.Item(GetColumnName(EnumColumns.EntityType))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.EntityCode))) _
                                Then ret.EntityCode = DR.Item(GetColumnName(EnumColumns.EntityCode))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Scode))) _
                                Then ret.Scode = DR.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Name))) _
                                Then ret.Name = DR.Item(GetColumnName(EnumColumns.Name))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Remarks))) _
                                Then ret.Remarks = DR.Item(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Isactive))) _
                                Then ret.Isactive = DR.Item(GetColumnName(EnumColumns.Isactive))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Servernow))) _
                                Then ret.Servernow = DR.Item(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.EventDate))) _
                                Then ret.EventDate = DR.Item(GetColumnName(EnumColumns.EventDate))
                        If Not IsDBNull(DR.Item(GetColumnName(EnumColumns.Remindtype))) _
                                Then ret.Remindtype = DR.Item(GetColumnName(EnumColumns.Remindtype))
                    End If
                    ' The reader is closed before the connection; on the error path the Using
                    ' blocks still dispose the command and the connection.
                    DR.Close()
                    DR = Nothing
                    cn.Close()
                Catch ex As Exception
                    LogError(ex, " :: GeneralEvents_DAO.LoadItem")
                    ' Nothing marks a failure, distinct from the empty object returned for a
                    ' missing row.
                    ret = Nothing
                End Try
            End Using
        End Using
        ' The cache is overwritten even by a miss or by Nothing, so after a failed load a getter
        ' for any nonzero Serial loads from the database again.
        If UpdateInternalObj Then
            DataObj = ret
        End If
        Return ret
    End Function

    Public Function SaveData(ByVal Serial As Integer, ByVal EntityType As Integer, ByVal EntityCode As Integer, _
                             ByVal Scode As Integer, ByVal Name As String, ByVal Remarks As String, _
                             ByVal Isactive As Integer, ByVal EventDate As Integer, _
                             ByVal Remindtype As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult

        Dim ret As New SaveResult
        Dim cn As SqlConnection = Nothing
        ' TransactionIsUsed records who owns the connection: False means this method created it
        ' and must open, close and dispose it; True means it belongs to the caller's transaction,
        ' which needs an open connection.
        Dim TransactionIsUsed As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            TransactionIsUsed = True
        End If
        Using cmd As New SqlCommand("AddGeneralEvent", cn)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Parameter names are @ plus the column name from GetColumnName, so they must
                ' match the stored procedure's parameter names exactly, for example @EntityType.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.EntityType), EntityType)
                .AddWithValue("@" & GetColumnName(EnumColumns.EntityCode), EntityCode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Isactive), Isactive)
                .AddWithValue("@" & GetColumnName(EnumColumns.EventDate), EventDate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remindtype), Remindtype)
                ' Output parameter, readable only after ExecuteNonQuery returns.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If TransactionIsUsed Then
                ' SqlClient refuses to run a command on a connection that has a pending local
                ' transaction unless the command is enlisted in it, so the caller's transaction is
                ' attached here.
                cmd.Transaction = DBTrans
            End If
            Try
                If Not TransactionIsUsed Then
                    cn.Open()
                End If
                cmd.ExecuteNonQuery()
                ' Only a new row reads the output: SaveData(0, ...) with @newcode set to 57
                ' returns 57 in the result, while SaveData(12, ...) returns 12 whatever @newcode
                ' holds.
                If Serial = 0 Then
                    Serial = cmd.Parameters("@newcode").Value
                End If
                If Not TransactionIsUsed Then
                    cn.Close()
                End If
                ret.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::GeneralEvents_DAO.SaveData")
                ' Error number 2601 is reported as SavedBefore and every other SQL error as
                ' Error_, in both cases with key 0 and after logging.
                If ex.Number = 2601 Then
                    ret.Finish(0, Result.SavedBefore, "")
                Else
                    ret.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::GeneralEvents_DAO.SaveData")
                ret.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; the caller's transaction
                ' connection stays open for its further commands.
                If Not TransactionIsUsed Then
                    cn.Dispose()
                End If
            End Try
        End Using
        Return ret
    End Function

    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteGeneralEvent

        ' Nothing converts to the enum's value 0, which is Error_, so every path that does not set
        ' Success returns Error_.
        Dim ret As EnumDeleteGeneralEvent = Nothing
        Dim cn As SqlConnection = Nothing
        Dim TransactionIsUsed As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            TransactionIsUsed = True
        End If
        Using cmd As New SqlCommand("DeleteGeneralEvent", cn)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' The procedure's verdict text, up to 100 characters; only the exact string "1"
                ' counts as success.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If TransactionIsUsed Then
                    cmd.Transaction = DBTrans
                Else
                    cn.Open()
                End If
                cmd.ExecuteNonQuery()
                If Not TransactionIsUsed Then
                    cn.Close()
                End If
                ' Output values are readable once ExecuteNonQuery returns, so closing the owned
                ' connection first does not lose @errtxt.
                Dim Res As String = cmd.Parameters("@errtxt").Value.ToString
                If Res = "1" Then
                    ret = EnumDeleteGeneralEvent.Success
                Else
                    ' Outside a transaction a negative verdict just leaves ret at Error_; inside
                    ' one it becomes an exception so the caller's batch fails.
                    If TransactionIsUsed Then
                        ' Thrown into this method's own Catch, which logs it and throws again.
                        Throw New Exception
                    End If
                End If
            Catch ex As Exception
                LogError(ex, " ::GeneralEvents_DAO.DeleteItem")
                ' Inside a transaction the error escapes to the caller, which owns the rollback;
                ' the original exception is only logged, not attached.
                If TransactionIsUsed Then
                    Throw New Exception
                End If
                ret = EnumDeleteGeneralEvent.Error_
            Finally
                If Not TransactionIsUsed Then
                    cn.Dispose()
                End If
            End Try
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Deletes a list of events as one unit. Without a caller's transaction it opens a connection,
    ''' begins its own transaction, deletes each Serial through DeleteItem and commits only if all
    ''' succeed, otherwise rolling back and returning False. With a caller's transaction it adds the
    ''' deletes to it and throws on the first failure, leaving rollback to the caller. An empty list
    ''' returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim ret As Boolean = False
        Dim cn As SqlConnection = Nothing
        Dim TransactionIsUsed As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            TransactionIsUsed = True
        End If
        Try
            If Not TransactionIsUsed Then
                ' The connection is opened first because BeginTransaction needs an open
                ' connection.
                cn.Open()
                ' DBTrans is ByRef, so a caller that passed Nothing holds this transaction during
                ' the call. It is set back to Nothing once committed or rolled back.
                DBTrans = cn.BeginTransaction()
            End If

            For Each Serial As Integer In Serials
                ' DeleteItem receives a non-Nothing transaction here, so it either returns Success
                ' or throws; either way the loop stops at the first failed Serial, and the earlier
                ' deletes are discarded when the transaction rolls back.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteGeneralEvent.Success Then
                    Throw New Exception
                End If
            Next
            If Not TransactionIsUsed Then
                ' Nothing is committed until every Serial is deleted; clearing DBTrans afterwards
                ' tells the Catch below there is nothing left to roll back.
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If
            ret = True
        Catch ex As Exception
            LogError(ex, " ::GeneralEvents_DAO.DeleteSomeItems")
            ret = False
            ' A failure inside the caller's transaction is logged and rethrown as a plain
            ' Exception; the caller decides whether to roll back.
            If TransactionIsUsed Then
                Throw New Exception
            Else
                ' DBTrans is Nothing when the failure came before BeginTransaction or after the
                ' commit, so rollback runs only while this method's own transaction is still open.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                cn.Dispose()
            End If

        End Try
        Return ret
    End Function

    ''' <summary>
    ''' Deletes every event matching Filters: it first selects their Serials with GetDataTable, then
    ''' hands the list to the Serial-based overload, so the same transaction rules apply. It returns
    ''' False when the query yields no table and True when nothing matches.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim ret As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)

        ' Only Serial is selected, with no paging, row limit, sort, random order or grouping;
        ' DBTrans is passed so the lookup runs inside the caller's transaction and sees its
        ' uncommitted changes.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , False, , DBTrans)
        ' A failed query outside a transaction leaves the DataSet without tables, and that case
        ' ends here without deleting anything.
        If Ds.Tables.Count = 0 Then Return False
        For Each DR As DataRow In Ds.Tables(0).Rows
            Serials.Add(DR.Item(GetColumnName(EnumColumns.Serial)))
        Next
        ' When the caller passed no transaction, DBTrans is still Nothing here, so the overload
        ' opens and manages its own.
        If DeleteSomeItems(Serials, DBTrans) Then
            ret = True
        End If
        Return ret
    End Function

#End Region

#Region "Get List of DataTable"

    ''' <summary>
    ''' Builds and runs one SELECT on GeneralEvents and returns its result sets as tables d0 and,
    ''' when paging, d1. Unpaged, the SQL is for example: select top 10 Serial,Name From
    ''' [GeneralEvents] where Serial&lt;&gt;0 and ... order by [Name]. Paged for rows 11 to 20 it
    ''' is: with tbl as (select Serial,Name,Row_number() over ( order by [Name]) as 'RowNumber' From
    ''' ...)select * from tbl where RowNumber between 11 and 20 order by RowNumber; then the same
    ''' CTE with count(*) as RowsCount from tbl, so d0 holds the page and d1 the total.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                        Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                        Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                        Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                        Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim Str As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim RowNumberExists As Boolean = False
        ' Paging is on only when RowNumber is given and its Enable flag is True; a disabled range
        ' behaves as if none were passed.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                RowNumberExists = True
            End If
        End If

        With Str
            If RowNumberExists Then
                ' The CTE is opened now because its text is reused later for the total count.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    ' In the unpaged path top N goes straight after select; in the paged path it
                    ' is applied to the outer select at the end. Zero or a negative count means no
                    ' limit.
                    .Append(" top " & ResultsCount & " ")
                End If
            End If

            ' Every column is followed by a comma; the paged path keeps the last one before
            ' Row_number, and the unpaged path removes it below.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            If RowNumberExists Then
                .Append("Row_number() over ( order by ")
                Dim SortByExistsInCols As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by "; that prefix is cut
                        ' off so only the key list goes inside the over clause, for example
                        ' [EventDate] desc,[Name]. With RandomResults the list ends with ,newid(),
                        ' which makes the numbering random among ties.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortByExistsInCols = False
                    End If
                Else
                    SortByExistsInCols = False
                End If

                ' With no sort columns, rows are numbered by serial. EnumColumns contains Serial, so
                ' this loop finds it and the first-column fallback is reached only when a group by
                ' leaves serial out.
                If Not SortByExistsInCols Then
                    Dim s() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To s.Length - 1
                        ' The name test is case-insensitive. A non-empty GroupBy without Serial
                        ' rules Serial out because the window's ORDER BY may only use grouped
                        ' columns.
                        If s(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortByExistsInCols = True
                            Exit For
                        End If
                    Next
                    If Not SortByExistsInCols Then
                        ' Falls back to the first requested column, so Cols must then hold at
                        ' least one entry.
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Unpaged path only: drops the comma left after the last column.
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 always opens the WHERE clause, so each criterion from Getfilters can start
            ' with its own and/or; it also excludes any row whose Serial is 0.
            .Append(" From [GeneralEvents] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters returns the criteria text and adds to PList one SqlParameter for each
            ' text, range or other parameterized value it writes.
            .Append(Getfilters(Filters, PList))

            'Groub By
            If Not IsNothing(GroupBy) Then

                If GroupBy.Count > 0 Then
                    ' GROUP BY comes after the filters and before the ORDER BY or the closing of
                    ' the CTE; the listed columns are joined with commas.
                    .Append(" Group by ")
                    For Each Col As EnumColumns In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If

            End If

            If Not RowNumberExists Then
                ' With no sort columns and no random order this appends nothing, leaving the row
                ' order up to SQL Server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' CTEStr captures everything so far, the whole CTE plus ")select ", so the count
                ' statement below reuses the identical filters, parameters and grouping.
                Dim CTEStr As String = .ToString

                If ResultsCount > 0 Then
                    ' top applies to the outer select, after numbering, so it caps the page but
                    ' not the total in RowsCount.
                    .Append(" top " & ResultsCount)
                End If

                .Append(" * from tbl")

                ' RowNumberExists already required Enable, so on this path the range is always
                ' applied.
                If RowNumber.Enable = True Then
                    ' Both bounds are inclusive and written into the SQL as text; FromValue 11 and
                    ' ToValue 20 return the rows numbered 11 through 20.
                    .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                End If

                .Append(" order by RowNumber")
                .Append(";")
                ' A semicolon separates the two statements, so one Fill yields two tables: the
                ' page and a one-row table holding RowsCount.
                .Append(CTEStr)
                .Append(" count(*) as RowsCount from tbl")

            End If


        End With
        ' The DataSet is named D, and its tables are renamed d0, d1 after filling.
        Dim ret As New DataSet("D")


        Dim cn As SqlConnection = Nothing
        ' Without a transaction a new, unopened connection is used; SqlDataAdapter.Fill opens a
        ' closed connection itself and closes it again afterwards.
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
        End If
        Using da As New SqlCommand(Str.ToString, cn)
            Str = Nothing
            ' Moves the parameters Getfilters collected onto the command, matching the numbered
            ' names in the SQL text.
            If PList.Count > 0 Then
                For Each SqlP As SqlParameter In PList
                    da.Parameters.Add(SqlP)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                ' Needed for the same reason as in SaveData: a command on a connection with a
                ' pending transaction must be enlisted in it.
                da.Transaction = DBTrans
            End If
            Using DataAdapter As New SqlDataAdapter(da)
                Try
                    DataAdapter.Fill(ret)
                    For i As Integer = 0 To ret.Tables.Count - 1
                        ' Tables are renamed by position, so callers can rely on the names d0 and
                        ' d1.
                        ret.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::GeneralEvents_DAO.GetDataTable")
                    ' Inside a transaction the error is rethrown with the full original text so
                    ' the caller can roll back; outside one it is only logged, and the DataSet is
                    ' returned as it stands.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return ret
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable back to GeneralEvents in one transaction: Added
    ''' rows are inserted, Modified rows updated by PrimaryColumn, and Deleted rows removed through
    ''' DeleteItem. Only the columns in Columns are written, and the table needs a column named
    ''' after each of them, plus Serial when rows are added. Returns True on success; outside a
    ''' caller's transaction any failure rolls everything back and returns False.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), _
                                     ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim InsertQuery As New StringBuilder("Insert Into GeneralEvents (")
        Dim UpdateQuery As New StringBuilder("Update GeneralEvents set ")
        Dim tmp As New StringBuilder
        ' For Columns {Name, Remarks} and PrimaryColumn Serial this builds Insert Into
        ' GeneralEvents ([Name],[Remarks]) values (@Name,@Remarks); set @newcode=@@identity and
        ' Update GeneralEvents set Name=@Name,Remarks=@Remarks where Serial=@Serial.
        For Each Col As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' tmp gathers the VALUES list; checking its length puts commas only between names.
            If tmp.Length <> 0 Then
                tmp.Append(",")
            End If
            tmp.Append("@").Append(GetColumnName(Col))
            UpdateQuery.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        ' @@identity is the last identity value generated on this connection's session; it is
        ' handed back through the @newcode output parameter.
        InsertQuery.Append(") values (").Append(tmp.ToString).Append("); set @newcode=@@identity")
        tmp = Nothing
        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim SaveSuccess As Boolean
        Dim cn As SqlConnection = Nothing
        Dim TransactionIsUsed As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            TransactionIsUsed = True
        End If

        Using cmd As New SqlCommand("", cn)
            Try
                If Not TransactionIsUsed Then
                    cn.Open()
                    ' Without a caller's transaction one is started here, so either every row's
                    ' change is committed or none is.
                    DBTrans = cn.BeginTransaction()
                End If
                ' Set in both cases, since DBTrans is never Nothing past this point.
                cmd.Transaction = DBTrans
                For Each DR As DataRow In Tablex.Rows
                    ' Unchanged rows match no Case and are skipped.
                    Select Case DR.RowState

                        Case DataRowState.Added, DataRowState.Modified
                            If DR.RowState = DataRowState.Added Then
                                cmd.CommandText = InsertQuery.ToString
                            Else
                                cmd.CommandText = UpdateQuery.ToString
                            End If
                            With cmd.Parameters
                                ' One command is reused for every row, so the previous row's
                                ' parameters are cleared first.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Values are read from the row by column name, so the
                                    ' DataTable's column names must match GetColumnName; a DBNull
                                    ' value is sent as SQL NULL.
                                    .AddWithValue("@" & GetColumnName(Col), DR.Item(GetColumnName(Col)))
                                Next
                                If DR.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' For updates the key comes from the row's current value, so
                                    ' the key column value in the DataTable decides which database
                                    ' row is updated.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), DR.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            If DR.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column,
                                ' whatever PrimaryColumn was; row states are left as they are,
                                ' since AcceptChanges is not called here.
                                DR.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes
                            ' from its Original version. Inside this transaction, DeleteItem
                            ' throws on failure, so one failed delete rolls back the whole
                            ' batch.
                            DeleteItem(DR.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)

                    End Select
                Next
                ' Commits only a transaction started here; clearing DBTrans keeps the Catch from
                ' rolling back a committed transaction.
                If Not TransactionIsUsed Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    cn.Close()
                End If
                SaveSuccess = True
            Catch ex As Exception
                LogError(ex, " ::GeneralEvents_DAO.UpdateDataTable")
                SaveSuccess = False
                ' With the caller's transaction, the failure is logged and rethrown as a plain
                ' Exception, and nothing is rolled back here.
                If TransactionIsUsed Then
                    Throw New Exception
                Else
                    ' DBTrans is Nothing only if opening the connection or starting the
                    ' transaction failed, or the commit already ran.
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    cn.Dispose()
                End If
            End Try
        End Using
        Return SaveSuccess
    End Function
#End Region

#Region "List of DataObj"

    ''' <summary>
    ''' Plain holder for one GeneralEvents row, filled by LoadItem, GetListDataObj and GetObject and
    ''' cached in DataObj.
    ''' </summary>
    Public Class GeneralEventInfo
        Public Serial As Integer
        Public EntityType As Integer
        Public EntityCode As Integer
        Public Scode As Integer
        ''' <summary>
        ''' Name and Remarks start as empty strings, so a NULL or unselected column leaves them
        ''' empty rather than Nothing.
        ''' </summary>
        Public Name As String = ""
        Public Remarks As String = ""
        Public Isactive As Integer
        ''' <summary>
        ''' Stays at DateTime.MinValue when the column is NULL or not selected.
        ''' </summary>
        Public Servernow As DateTime
        Public EventDate As Integer
        Public Remindtype As Integer
    End Class

    ''' <summary>
    ''' One WHERE condition for Getfilters, giving the column, how the value is written, the
    ''' comparison, the and/or joining it to the text before, and any bracket.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' Read according to DataType: its text for Txt, a RangeInfo for RangeValues, an Integer
        ''' for Int, whatever GetSerialsStrFromList takes for ListOfInteger, and the raw object
        ''' otherwise.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Used only for Contains on text, where it chooses the separator GetSearchQuery puts
        ''' between words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The optional arguments default to joining with and, no brackets, and And_ between the
        ''' words of a Contains search.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, _
                       ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                            Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                            Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)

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
    ''' One ORDER BY entry; GetSortQuery writes it as the bracketed column name, followed by desc
    ''' when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region

#Region "Get List Of DataObj"
    ''' <summary>
    ''' Runs GetDataTable with the same inputs, without random order or a transaction, and turns
    ''' each row of the first table into a GeneralEventInfo. Only the fields named in Cols are
    ''' copied, and the rest keep their defaults. Any failure returns Nothing, so callers can tell
    ''' Nothing, an error, from an empty list, no match.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, _
                                    Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                    Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of GeneralEventInfo)
        Dim ret As New List(Of GeneralEventInfo)
        Try
            ' With paging on, the first table is the page and the count table is ignored; a failed
            ' query leaves no tables, so Tables(0) throws and the Catch returns Nothing.
            For Each DR As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim NewObj As New GeneralEventInfo
                ' Walking Cols rather than the row's columns means extra columns such as RowNumber
                ' are ignored, while a column in Cols that the result lacks throws.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Serial = DR.Item(GetColumnName(Col))
                        Case EnumColumns.EntityType
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.EntityType = DR.Item(GetColumnName(Col))
                        Case EnumColumns.EntityCode
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.EntityCode = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Scode = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Name
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Name = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Remarks = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Isactive
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Isactive = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Servernow = DR.Item(GetColumnName(Col))
                        Case EnumColumns.EventDate
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.EventDate = DR.Item(GetColumnName(Col))
                        Case EnumColumns.Remindtype
                            If Not IsDBNull(DR.Item(GetColumnName(Col))) Then _
                                NewObj.Remindtype = DR.Item(GetColumnName(Col))
                    End Select
                Next
                ret.Add(NewObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: GeneralEvents_DAO.GetListDataObj")
            ret = Nothing
        End Try
        Return ret
    End Function
#End Region

#Region "Get Object - Create an instance of this generic item"
    ''' <summary>
    ''' Builds a GeneralEventInfo from the arguments without touching the database or DataObj.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal EntityType As Integer, ByVal EntityCode As Integer, ByVal Scode As Integer, ByVal Name As String, ByVal Remarks As String, ByVal Isactive As Integer, ByVal Servernow As DateTime, ByVal EventDate As Integer, ByVal Remindtype As Integer) As GeneralEventInfo
        Dim ret As New GeneralEventInfo
        With ret
            .Serial = Serial
            .EntityType = EntityType
            .EntityCode = EntityCode
            .Scode = Scode
            .Name = Name
            .Remarks = Remarks
            .Isactive = Isactive
            .Servernow = Servernow
            .EventDate = EventDate
            .Remindtype = Remindtype
        End With
        Return ret
    End Function
#End Region


#Region "Properties : Readonly or Read / Write - Operations run on table items"

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes EntityType. The getter returns the
    ''' cached item's value when it holds Serial and loads the row otherwise. The
    ''' setter writes one column with a parameterized UPDATE keyed by Serial, then copies the
    ''' value into the cached item if it holds Serial. UpdateDB False changes only the cache; UpdateInternalObj
    ''' False changes only the database.
    ''' </summary>
    Default Public Property EntityType(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.EntityType
            End If
            ' LoadItem runs with its default UpdateInternalObj True, so the loaded row becomes the
            ' cache and the next read of this Serial is served from it; the result goes through
            ' CheckLoaded before the field is read.
            Return CheckLoaded(LoadItem(Serial), Serial).EntityType
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.EntityType)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                ' Produces, for example, Update GeneralEvents set [EntityType]=@EntityType where
                ' Serial=42; Serial is an Integer, so appending it as text adds only digits.
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    ' The caller's connection is used as it is and is neither opened nor closed
                    ' here.
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    ' The new value is always passed as a parameter, typed from the value it
                    ' holds.
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        ' No row count is checked, so a Serial with no row updates nothing and
                        ' raises no error.
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a caller's transaction, the failure is rethrown without
                        ' logging so the caller can roll back. Otherwise it is logged and then
                        ' rethrown the same way.
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.EntityType")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' Reached only when the UPDATE succeeded or was skipped, since a failure throws above;
            ' the cache is never loaded here, only patched if it already holds this Serial.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.EntityType = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same cache-first read and one-column write as EntityType, for the EntityCode column; it is
    ''' called by name, since only EntityType is the default property.
    ''' </summary>
    Public Property EntityCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.EntityCode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).EntityCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.EntityCode)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.EntityCode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.EntityCode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' For Scode. After a set with UpdateDB False, reads return the cached value rather than the
    ''' database's for as long as the cache holds this Serial.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Scode)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' String form of the same pattern; a NULL Name reads back as an empty string, because
    ''' GeneralEventInfo starts Name empty and LoadItem skips DBNull.
    ''' </summary>
    Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            ' UpdateDB False skips the database entirely and goes straight to the cache update
            ' below.
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Name)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Name")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for Remarks; with UpdateInternalObj False the cache keeps its old text even
    ''' though the database changed.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Remarks)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Remarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remarks = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Isactive is an Integer here; any Integer is written, and no range is enforced.
    ''' </summary>
    Public Property Isactive(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Isactive
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Isactive
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Isactive)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Isactive")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Isactive = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' SaveData never sends Servernow, so this setter is the only way this class writes it. The
    ''' value travels as a DateTime parameter, so a value below the SQL datetime range, such as the
    ''' DateTime.MinValue an unloaded field holds, makes the setter throw.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As DateTime)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Servernow)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' EventDate is read and written as an Integer, not a DateTime, and passed through unchanged.
    ''' </summary>
    Public Property EventDate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.EventDate
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).EventDate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.EventDate)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.EventDate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.EventDate = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for Remindtype; the getter returns 0 when the column is NULL.
    ''' </summary>
    Public Property Remindtype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                             Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remindtype
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Remindtype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim tmp As String = GetColumnName(EnumColumns.Remindtype)
                Dim Str As New StringBuilder("Update GeneralEvents set ")
                Str.Append("[").Append(tmp).Append("]=@").Append(tmp).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim cn As SqlConnection = Nothing
                Dim TransactionIsUsed As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    TransactionIsUsed = True
                End If
                Using cmd As New SqlCommand(Str.ToString, cn)
                    Str = Nothing
                    cmd.Parameters.AddWithValue("@" & tmp, value)
                    Try
                        If TransactionIsUsed Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not TransactionIsUsed Then
                            cn.Close()
                        End If
                    Catch ex As Exception
                        If TransactionIsUsed Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::GeneralEvents_DAO.Remindtype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransactionIsUsed Then
                            cn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remindtype = value
                End If
            End If
        End Set
    End Property


#End Region

#Region "Functions -Usually Private - used to support other procedures"

    ''' <summary>
    ''' Maps each EnumColumns value to its SQL column name; every query, parameter name and DataRow
    ''' lookup in this class goes through it, so renaming a column means changing it here.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.EntityType
                Return "EntityType"
            Case EnumColumns.EntityCode
                Return "EntityCode"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Isactive
                Return "Isactive"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.EventDate
                Return "EventDate"
            Case EnumColumns.Remindtype
                Return "Remindtype"
            Case EnumColumns.NoColumnName
                ' NoColumnName maps to an empty name, and Getfilters writes no column for it.
                Return ""
            Case Else
                ' A value outside the enum comes back as its number in text, for example "15".
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns " order by [A] desc,[B]" for a sort list and adds newid() as the last key when
    ''' RandomResults is set, or " order by newid() " alone when there is no list; with neither, the
    ''' result is empty.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each SC As SortColumn In SortCols
                        ' Column names are bracketed; IIf adds " desc" for descending entries, and
                        ' each entry gets a trailing comma that the Remove below drops.
                        .Append("[").Append(GetColumnName(SC.Column)).Append("]").Append(IIf(SC.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' When sort columns were written, an order by already exists, so newid() is added
                ' as a further key; otherwise it becomes the only key.
                If Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Str.ToString
    End Function

    ''' <summary>
    ''' Builds the text that follows "where Serial&lt;&gt;0" in GetDataTable, one criterion at a
    ''' time in list order: joining word, optional opening bracket, column, operation and value,
    ''' then optional closing bracket. Integers and integer lists are written inline; other values
    ''' become parameters added to PList, named after the column and numbered by PList.Count so each
    ''' name is unique in the query.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Str As New StringBuilder
        If Not IsNothing(Filters) Then
            With Str
                Dim exist As Boolean = True
                For Each Fil As Criteria In Filters
                    exist = True
                    ' A RangeValues criterion whose RangeInfo has Enable False is dropped
                    ' entirely, including its joining word and any bracket.
                    If Fil.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Fil.KeyValue) Then
                            exist = DirectCast(Fil.KeyValue, RangeInfo).Enable
                        End If
                    End If

                    If exist Then
                        Select Case Fil.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ adds no joining word, so this criterion's text follows the
                            ' previous one directly.
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case Fil.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Fil.Operation
                            Case EnumOperation.Contains
                                ' For Contains the operation text comes first, and the column and
                                ' the value go inside one pair of parentheses, separated by a
                                ' comma and closed after the value below.
                                .Append(GetOperation(Fil.Operation)).Append("(")
                        End Select
                        Select Case Fil.ColName
                            ' NoColumnName writes no column name.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Fil.ColName))
                        End Select
                        Select Case Fil.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Fil.Operation))
                        End Select
                        Select Case Fil.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(Fil.ColName) & PList.Count
                                Select Case Fil.Operation
                                    Case EnumOperation.Contains
                                        ' Contains text is first rewritten by GetSearchQuery.
                                        PList.Add(New SqlParameter(PName, GetSearchQuery(Fil.KeyValue.ToString, Fil.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(PName, Fil.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' Integer lists are written inline as the text
                                ' GetSerialsStrFromList returns, not as parameters.
                                .Append(GetSerialsStrFromList(Fil.KeyValue))
                            Case EnumDataType.Int
                                ' Int values go through CInt and are written inline, so only a
                                ' number reaches the SQL; a value that does not convert throws.
                                .Append(CInt(Fil.KeyValue))
                            Case EnumDataType.RangeValues
                                ' Always True here, since a disabled range was skipped above.
                                If exist Then
                                    With DirectCast(Fil.KeyValue, RangeInfo)
                                        ' Writes the range as two parameters, "From And To", for
                                        ' example "@EventDate0 And @EventDate1".
                                        Dim PName As String = "@" & GetColumnName(Fil.ColName) & PList.Count
                                        PList.Add(New SqlParameter(PName, .FromValue))
                                        Str.Append(PName).Append(" And ")
                                        PName = "@" & GetColumnName(Fil.ColName) & PList.Count
                                        PList.Add(New SqlParameter(PName, .ToValue))
                                        Str.Append(PName)
                                    End With
                                End If
                            ' No_DATA writes no value, leaving only what the column and operation
                            ' produced.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type is sent as a parameter holding the raw
                                ' value, with SqlClient inferring the SQL type from the object.
                                Dim PName As String = "@" & GetColumnName(Fil.ColName) & PList.Count
                                PList.Add(New SqlParameter(PName, Fil.KeyValue))
                                .Append(PName)
                        End Select

                        Select Case Fil.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        ' The closing bracket goes after the value and after the Contains
                        ' parenthesis.
                        Select Case Fil.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If
                Next
            End With
        End If

        Return Str.ToString
    End Function

    ''' <summary>
    ''' Turns a search phrase into the word list used by a Contains filter. Words outside double
    ''' quotes are joined by And or Or as ContainsType says, and words inside a quoted run by near.
    ''' With And_, red "big dog" cat becomes red And "big near dog" And cat. With Empty_ no
    ''' separator is added, so the words run together.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim ret As New StringBuilder
        ' Splitting on spaces drops the empty words that two spaces in a row would give.
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim QuoteIsActive As Boolean = False

        With ret
            While i < Words.Length
                If i <> 0 Then
                    If QuoteIsActive Then
                        ' No near is added next to a word that is only a quote mark, so such a
                        ' quote is joined to its neighbour without a space.
                        If Words(i - 1) <> """" And Words(i) <> """" Then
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
                ' A word with an odd number of quote marks opens or closes a quoted run, and an
                ' even count, such as none or two, leaves it unchanged. The toggle comes after the
                ' separator is chosen, so the opening word is preceded by And or Or and the
                ' closing word by near.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If QuoteIsActive Then
                        QuoteIsActive = False
                    Else
                        QuoteIsActive = True
                    End If
                End If
                ret.Append(Words(i))
                i += 1
            End While
        End With


        Return ret.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and digits from s, case-insensitively, then
    ''' collapses whitespace to single spaces and trims. "The Big dog" becomes "Big dog", and the
    ''' word boundaries leave a word like "android" untouched.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim Exp As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match, with at most one whitespace character on either side, is replaced by a
        ' single space so the neighbouring words stay apart.
        Dim Res As String = System.Text.RegularExpressions.Regex.Replace(s, Exp, " ", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' The replacements leave runs of spaces behind, which are collapsed here.
        Res = System.Text.RegularExpressions.Regex.Replace(Res, "\s+", " ")
        Return Res.Trim
    End Function

#End Region

#Region "IDisposable Support"

    ''' <summary>
    ''' Drops the cached item on the first call only; later calls just set the flag again. The
    ''' disposing argument is not consulted, and no method checks the flag, so the instance keeps
    ''' working after Dispose.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


#End Region

End Class
