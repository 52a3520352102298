' Reads and writes rows of the POS_Outlets table (Serial, Pos, Outlet, Scode, Servernow) through
' SqlClient, one row at a time or as filtered, sorted or paged sets. GetDataTable turns a column
' list, Criteria filters, SortColumn entries and a RangeInfo page into one SQL text with numbered
' parameters, and DeleteSomeItems and GetListDataObj build on it. DeleteItem, DeleteSomeItems,
' UpdateDataTable and the column setters accept an optional caller's SqlTransaction. With one,
' they run on its connection and throw on failure so the caller can roll back. Without one, they
' open and release their own connection, and the multi-row writers begin and commit their own
' transaction. LoadItem fills a cached row, which the per-column properties read and keep in step
' with their writes.
Imports System.Text
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' Each call opens its own connection unless a transaction is passed, so the only state kept
''' between calls is the cached row and the disposed flag.
''' </summary>
Public Class POS_Outlets_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Last row loaded through LoadItem; the column setters update it when it holds their Serial.
    ''' Their getters return it instead of reading the database.
    ''' </summary>
    Dim DataObj As POS_OutletInfo = Nothing ' the object related to each dao file cantains all cols in the table as variables

    ''' <summary>
    ''' Plain holder with one public field per table column. A null column leaves its field at the
    ''' type default: 0, or the Date default for Servernow.
    ''' </summary>
    Public Class POS_OutletInfo
        Public Serial As Integer
        Public Pos As Integer
        Public Outlet As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Sub New()

        End Sub
    End Class

    ''' <summary>
    ''' Both values go to the base constructor; every method here connects through ConStr rather
    ''' than keeping a connection on the instance.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

#Region "--- Insert, Update,Delete, Load One Item, Save Data Table / Select by Serial ---"

    ''' <summary>
    ''' Reads the row with this Serial into a new object and leaves any null column at its field's
    ''' default. With no matching row, the object comes back with Serial 0 and all defaults. On any
    ''' error, the failure is logged and Nothing is returned. With UpdateInternalObj True, the
    ''' result replaces the cached row even when it is Nothing or that empty object.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As POS_OutletInfo
        ' This local has the same name as the field; Me.DataObj is assigned only after the
        ' connection is closed.
        Dim DataObj As New POS_OutletInfo
        Using DBCon As New SqlConnection(ConStr)
            ' Only the table and Serial column names are spliced into the text; the Serial value
            ' goes in as a parameter.
            Using DBCmd As New SqlCommand("select * from [" + "POS_Outlets" + "] where [" + GetColumnName(EnumColumns.Serial) + "]=@Serial", DBCon)
                DBCmd.Parameters.AddWithValue("@Serial", Serial)

                Try
                    DBCon.Open()
                    Dim Reader As SqlDataReader
                    Reader = DBCmd.ExecuteReader
                    If Reader.Read Then
                        ' Serial is copied from the argument, not the reader, and only when a row
                        ' was read, which is how a missing row shows up as Serial 0.
                        DataObj.Serial = Serial
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Pos))) Then
                            DataObj.Pos = CInt(Reader.Item(GetColumnName(EnumColumns.Pos)))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Outlet))) Then
                            DataObj.Outlet = CInt(Reader.Item(GetColumnName(EnumColumns.Outlet)))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Scode))) Then
                            DataObj.Scode = CInt(Reader.Item(GetColumnName(EnumColumns.Scode)))
                        End If
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Servernow))) Then
                            DataObj.Servernow = CDate(Reader.Item(GetColumnName(EnumColumns.Servernow)))
                        End If

                    End If
                    Reader.Close()
                    Reader = Nothing
                    DBCon.Close()
                Catch ex As Exception
                    LogError(ex, " :: POS_Outlets.LoadItem")
                    DataObj = Nothing
                End Try

            End Using
        End Using
        If UpdateInternalObj = True Then
            Me.DataObj = DataObj
        End If
        Return DataObj
    End Function

    ''' <summary>
    ''' Sends Serial, Pos, Outlet and Scode to the AddPOS_Outlet stored procedure; no Servernow
    ''' value is sent. Errors are not rethrown here, even inside a caller's transaction. They are
    ''' logged and returned as code 0, with SavedBefore for SqlException number 2601 and Error_ for
    ''' anything else, so a caller holding a transaction has to check the result to know whether to
    ''' roll back.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer,
ByVal Pos As Integer, ByVal Outlet As Integer, ByVal Scode As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult
        Dim DBCon As SqlConnection = Nothing
        Dim TransFlag As Boolean = False

        ' With a caller's transaction, its connection is borrowed and left open; opening,
        ' committing and disposing it stay with the caller.
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            TransFlag = True
        End If
        Using DBCmd As New SqlCommand("AddPOS_Outlet", DBCon)
            DBCmd.CommandType = CommandType.StoredProcedure

            With DBCmd.Parameters
                .AddWithValue("@" + GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" + GetColumnName(EnumColumns.Pos), Pos)
                .AddWithValue("@" + GetColumnName(EnumColumns.Outlet), Outlet)
                .AddWithValue("@" + GetColumnName(EnumColumns.Scode), Scode)

                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If TransFlag Then
                DBCmd.Transaction = DBTrans
            End If
            Try
                If TransFlag = False Then
                    DBCon.Open()
                End If
                DBCmd.ExecuteNonQuery()
                ' Example: SaveData(0, 3, 7, 1) returns the value the procedure writes to
                ' @newcode. SaveData(15, 3, 7, 1) returns 15 whatever @newcode holds.
                If Serial = 0 Then
                    Serial = CInt(DBCmd.Parameters("@newcode").Value)
                End If

                If TransFlag = False Then
                    DBCon.Close()
                End If

                Res.Finish(Serial, Result.Success, "")
            Catch sqlex As SqlException
                LogError(sqlex, " ::POS_Outlets.SaveData")
                If sqlex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::POS_Outlets.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection made here is disposed, on success and on failure alike; a
                ' borrowed one stays open.
                If TransFlag = False Then
                    DBCon.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Error_ is the first member, so it is also the value of a result variable that was never
    ''' assigned.
    ''' </summary>
    Public Enum EnumDeletePOS_Outlet
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Deletes the row with this Serial. A Serial that matches no row still counts as Success,
    ''' since the affected-row count is not checked. Outside a transaction, a failure is logged and
    ''' returned as Error_. Inside one, it is logged and a new, empty Exception is thrown, which
    ''' DeleteSomeItems and UpdateDataTable rely on to reach their rollback.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeletePOS_Outlet
        Dim Res As EnumDeletePOS_Outlet
        Dim DBCon As SqlConnection = Nothing
        Dim TransFlag As Boolean = False

        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            TransFlag = True
        End If
        Using DBCmd As New SqlCommand("DELETE FROM POS_Outlets WHERE Serial=@Serial", DBCon)
            DBCmd.CommandType = CommandType.Text
            With DBCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If TransFlag Then
                    DBCmd.Transaction = DBTrans
                Else
                    DBCon.Open()
                End If

                DBCmd.ExecuteNonQuery()

                If TransFlag = False Then
                    DBCon.Close()
                End If
                Res = EnumDeletePOS_Outlet.Success
            Catch ex As Exception
                LogError(ex, " ::POS_Outlets.DeleteItem")
                If TransFlag Then
                    'Throw an exception to be catched By DeleteSomeItems method and rolledback there
                    Throw New Exception
                End If
                Res = EnumDeletePOS_Outlet.Error_
            Finally
                If TransFlag = False Then
                    DBCon.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes all listed serials as one unit. Without a caller's transaction it opens and commits
    ''' its own, and DBTrans, being ByRef, holds it during the call and is set back to Nothing
    ''' afterwards. An empty list commits nothing and returns True. A failure rolls back and returns
    ''' False, or rethrows when the transaction came from the caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False

        Dim DBCon As SqlConnection = Nothing
        Dim TransFlag As Boolean = False

        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            TransFlag = True
        End If

        Try
            If TransFlag = False Then
                DBCon.Open()
                DBTrans = DBCon.BeginTransaction()
            End If

            Dim Ser As Integer
            ' The loop stops at the first failure. DBTrans is set on every path that reaches here,
            ' so DeleteItem throws instead of returning Error_, and the catch below rolls back
            ' every delete already done.
            For Each Ser In Serials
                If Me.DeleteItem(Ser, DBTrans) <> EnumDeletePOS_Outlet.Success Then
                    Throw New Exception
                End If
            Next
            If TransFlag = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                DBCon.Close()
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::POS_Outlets.DeleteSomeItems")
            Res = False
            If TransFlag Then
                ' The original exception is only logged; the caller gets a new Exception with no
                ' message and is expected to roll back its own transaction.
                Throw New Exception
            Else
                ' DBTrans can still be Nothing if Open or BeginTransaction failed, hence the check
                ' before Rollback.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                DBCon.Dispose()
            End If
        End Try
        Return Res
    End Function
    ''' <summary>
    ''' Selects the Serial of every row matching Filters, then deletes them through the list
    ''' overload on the same transaction. GetDataTable always adds Serial&lt;&gt;0, so rows with
    ''' Serial 0 are never chosen. A Nothing or empty filter list chooses every other row. When no
    ''' row matches, the Serial list is empty and the result is True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' Outside a transaction, a failed query is logged and can leave the DataSet without
        ' tables, which ends here as False. Inside one, GetDataTable throws instead.
        If Ds.Tables.Count = 0 Then Return False
        For Each DataRow As DataRow In Ds.Tables(0).Rows
            Serials.Add(CInt(DataRow.Item(GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(Serials, DBTrans) = True Then
            Res = True
        End If
        Return Res
    End Function

    ''' <summary>
    ''' Builds one SQL text from the arguments and fills a DataSet whose tables are renamed d0, d1
    ''' and so on. Without an enabled RowNumber range, it is a single select: optional top, the
    ''' listed columns, filters, group by and order by. With one, the select becomes a CTE named tbl
    ''' with a Row_number column. A second statement then counts the CTE's rows, so d0 holds the
    ''' page and d1 a single RowsCount row.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim SQuery As StringBuilder = New StringBuilder
        Dim PList As List(Of SqlParameter) = New List(Of SqlParameter)

        Dim WithNumberStatment As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable = True Then
                WithNumberStatment = True
            End If
        End If

        With SQuery
            If WithNumberStatment Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: ResultsCount 10 with Cols Serial and Pos gives "select  top 10
                ' Serial,Pos From [POS_Outlets] where Serial<>0 " before the filters. With
                ' numbering, top goes on the outer select instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            Dim C As EnumColumns
            For Each C In Cols
                ' Every column gets a trailing comma. With numbering, the last comma leads into
                ' Row_number; otherwise it is removed once the list ends.
                .Append(GetColumnName(C)).Append(",")
            Next

            If WithNumberStatment Then
                .Append("Row_number() over ( order by ")
                Dim CheckC As Boolean = True

                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", and cutting that
                        ' prefix leaves only the column list for the over clause. Example: Pos
                        ' descending gives "[Pos] desc", and RandomResults adds ",newid()". With
                        ' no sort columns, RandomResults has no effect on the numbering.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        CheckC = False
                    End If
                Else
                    CheckC = False
                End If
                ' With no sort columns, numbering falls back to the member of EnumColumns named
                ' serial. Cols(0) is used only if no member has that name or a group by leaves
                ' serial out.
                If CheckC = False Then
                    Dim X = [Enum].GetNames((GetType(EnumColumns)))
                    Dim J As Integer
                    For J = 0 To X.Length - 1
                        If X(J).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            CheckC = True
                            Exit For
                        End If
                    Next

                    If CheckC = False Then
                        ' This fallback orders the numbering by the first listed column, so Cols
                        ' needs at least one entry here.
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1) 'remove last chr , from quary builder
            End If
            ' The where clause always starts with Serial<>0, so rows with Serial 0 never come
            ' back. Each criterion's And/Or links it to what precedes it, including the first
            ' criterion, which links to this condition.
            .Append(" From [").Append("POS_Outlets").Append("] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))

            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    Dim GroupCol As EnumColumns
                    For Each GroupCol In GroupBy
                        .Append(GetColumnName(GroupCol)).Append(",")
                    Next
                    .Remove(.Length - 1, 1) 'remove last chr , from quary builder
                End If
            End If

            If Not WithNumberStatment Then
                ' Without numbering, the sort follows group by. With no sort columns and
                ' RandomResults False, nothing is appended and row order is left to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' st now holds the whole CTE up to and including ")select ". Appending " count(*)
                ' as RowsCount from tbl" to it later gives a second statement that counts the same
                ' filtered rows, without top or the page range.
                Dim st As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If

                .Append(" * from tbl")

                If RowNumber.Enable Then
                    ' This Enable check always passes, since numbering is on only when Enable is
                    ' True. Example: FromValue 11 and ToValue 20 with no top give ")select  * from
                    ' tbl where RowNumber between 11 and 20 order by RowNumber", then ";" and the
                    ' counting statement. Rows 11 through 20 land in d0 and the total in d1.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If

                .Append(" order by RowNumber")
                .Append(";").Append(st).Append(" count(*) as RowsCount from tbl")
                st = Nothing
            End If
        End With

        Dim DS As New DataSet("D")
        Dim DBCon As SqlConnection = Nothing

        ' Without a transaction, the connection is left closed; SqlDataAdapter.Fill opens a closed
        ' connection itself and closes it again afterwards.
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
        End If
        Using DBComm As New SqlCommand(SQuery.ToString, DBCon)
            SQuery = Nothing

            If PList.Count > 0 Then
                Dim sp As SqlParameter
                For Each sp In PList
                    DBComm.Parameters.Add(sp)
                Next
                PList.Clear()
            End If
            PList = Nothing

            If Not IsNothing(DBTrans) Then
                DBComm.Transaction = DBTrans
            End If

            Using adp As New SqlDataAdapter(DBComm)
                Try
                    adp.Fill(DS)
                    Dim J As Integer
                    For J = 0 To DS.Tables.Count - 1
                        DS.Tables(J).TableName = "d" & J
                    Next
                Catch ex As Exception
                    LogError(ex, " ::POS_Outlets.GetDataTable")
                    ' Outside a transaction, the error is only logged and the DataSet is returned
                    ' as filled so far, possibly with no tables, so callers check Tables.Count.
                    ' Inside one, it is rethrown with the full exception text as its message.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return DS
    End Function

    ''' <summary>
    ''' Writes every Added or Modified row of Tablex as an insert or update, and deletes every
    ''' Deleted row by its original Serial, all in one transaction. Only the columns in Columns are
    ''' sent, and updates match on PrimaryColumn. Unchanged and Detached rows are skipped, and row
    ''' states are not reset here. Inserted rows get their new identity written into the Serial
    ''' column, so Tablex needs that column.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim InsertQuery As StringBuilder = New StringBuilder("Insert Into " & "POS_Outlets" & " (")
        Dim UpdateQuery As StringBuilder = New StringBuilder("Update " & "POS_Outlets" & " set ")
        Dim UpdateAddQuery As StringBuilder = New StringBuilder
        Dim C As EnumColumns
        For Each C In Columns
            InsertQuery.Append("[").Append(GetColumnName(C)).Append("]").Append(",")
            If UpdateAddQuery.Length <> 0 Then
                UpdateAddQuery.Append(",")
            End If
            UpdateAddQuery.Append("@").Append(GetColumnName(C))
            UpdateQuery.Append(GetColumnName(C)).Append("=@").Append(GetColumnName(C)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        ' Example: Columns Pos and Outlet give "Insert Into POS_Outlets ([Pos],[Outlet]) values
        ' (@Pos,@Outlet); set @newcode=@@identity". @@identity returns the last identity value
        ' made on this connection.
        InsertQuery.Append(") values (").Append(UpdateAddQuery.ToString).Append("); set @newcode=@@identity")
        UpdateAddQuery = Nothing

        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        ' Example: the same columns with PrimaryColumn Serial give "Update POS_Outlets set
        ' Pos=@Pos,Outlet=@Outlet where Serial=@Serial".
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim DBCon As SqlConnection = Nothing
        Dim TransFlag As Boolean = False
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            TransFlag = True
        End If

        Using DbComm As New SqlCommand("", DBCon)
            Try
                If TransFlag = False Then
                    DBCon.Open()
                    ' DBTrans is ByRef, so when no transaction is passed, the caller's variable
                    ' holds the one opened here during the call. It is set back to Nothing once
                    ' committed or rolled back.
                    DBTrans = DBCon.BeginTransaction()
                End If
                ' DBTrans is set here on both paths: either the caller's transaction or the one
                ' just begun.
                DbComm.Transaction = DBTrans
                Dim DataRow As DataRow
                For Each DataRow In Tablex.Rows
                    Select Case DataRow.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If DataRow.RowState = DataRowState.Added Then
                                DbComm.CommandText = InsertQuery.ToString
                            Else
                                DbComm.CommandText = UpdateQuery.ToString
                            End If
                            With DbComm.Parameters
                                ' One command is reused for every row, and inserts and updates
                                ' need different parameter sets, so the parameters are rebuilt per
                                ' row.
                                .Clear()
                                For Each C In Columns
                                    .AddWithValue("@" + GetColumnName(C), DataRow.Item(GetColumnName(C)))
                                Next

                                If DataRow.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" + GetColumnName(PrimaryColumn), DataRow.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            DbComm.ExecuteNonQuery()

                            If DataRow.RowState = DataRowState.Added Then
                                DataRow.Item(GetColumnName(EnumColumns.Serial)) = DbComm.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A Deleted row's current values cannot be read, so its Serial comes
                            ' from the Original version. DeleteItem gets the transaction, so a
                            ' failed delete throws into the catch below instead of returning
                            ' Error_.
                            DeleteItem(CInt(DataRow.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next

                ' The commit is reached only when every row went through; any exception skips it,
                ' and the catch rolls back all rows.
                If TransFlag = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    DBCon.Close()
                End If
                Res = True
            Catch ex As Exception
                LogError(ex, " ::POS_Outlets.UpdateDataTable")
                Res = False
                If TransFlag Then
                    'Throw an exception to be catched by Calling Function and rolledback there
                    Throw New Exception
                Else
                    ' As in DeleteSomeItems, DBTrans is still Nothing if Open or BeginTransaction
                    ' failed.
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    DBCon.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function


    ''' <summary>
    ''' Runs GetDataTable without a transaction and with RandomResults off, then copies each row of
    ''' the first table into a new POS_OutletInfo. Only fields named in Cols are filled; the rest,
    ''' and any null column, keep their defaults. With paging, the first table is the page and the
    ''' RowsCount table is not read. Any error, including a query that left no table, is logged and
    ''' Nothing is returned instead of a partial list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of POS_OutletInfo)
        Dim DataList As New List(Of POS_OutletInfo)
        Try

            For Each DataRow As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim DataObj As New POS_OutletInfo
                For Each C As EnumColumns In Cols
                    Select Case C
                        Case EnumColumns.Serial
                            If Not IsDBNull(DataRow.Item(GetColumnName(C))) Then
                                DataObj.Serial = CInt(DataRow.Item(GetColumnName(C)))
                            End If
                        Case EnumColumns.Pos
                            If Not IsDBNull(DataRow.Item(GetColumnName(C))) Then
                                DataObj.Pos = CInt(DataRow.Item(GetColumnName(C)))
                            End If
                        Case EnumColumns.Outlet
                            If Not IsDBNull(DataRow.Item(GetColumnName(C))) Then
                                DataObj.Outlet = CInt(DataRow.Item(GetColumnName(C)))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(DataRow.Item(GetColumnName(C))) Then
                                DataObj.Scode = CInt(DataRow.Item(GetColumnName(C)))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(DataRow.Item(GetColumnName(C))) Then
                                DataObj.Servernow = CDate(DataRow.Item(GetColumnName(C)))
                            End If
                    End Select
                Next
                DataList.Add(DataObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: POS_Outlets.GetListDataObj")
            DataList = Nothing
        End Try

        Return DataList
    End Function

    ''' <summary>
    ''' Builds an object from the given values without touching the database or the cached row.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, _
ByVal Pos As Integer, ByVal Outlet As Integer, ByVal Scode As Integer, ByVal Servernow As Date) As POS_OutletInfo
        Dim DataObj As New POS_OutletInfo
        With DataObj
            .Serial = Serial
            .Pos = Pos
            .Outlet = Outlet
            .Scode = Scode
            .Servernow = Servernow
        End With
        Return DataObj
    End Function

#End Region

#Region "                                               Updating one field                                     "

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Pos. The getter returns the cached object
    ''' when it holds this Serial. Otherwise it loads by Serial, and it throws if LoadItem returns
    ''' Nothing.
    ''' </summary>
    Default Public Property Pos(ByVal Serial As Integer, _
 Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Pos
            Else
                ' LoadItem runs with UpdateInternalObj True, so reading another Serial replaces
                ' the cached row with the one just loaded. The next read of any column for that
                ' Serial then comes from the cache.
                Return CheckLoaded(LoadItem(Serial), Serial).Pos
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As StringBuilder = New StringBuilder("Update " & "POS_Outlets" & " set ")
                Dim Col As String = GetColumnName(EnumColumns.Pos)
                UpdateQuery.Append("[").Append(Col).Append("]=@").Append(Col)
                ' Example: setting Pos to 4 for Serial 42 sends "Update POS_Outlets set [Pos]=@Pos
                ' where Serial=42" with @Pos holding 4. A Serial that matches no row updates
                ' nothing and raises no error.
                UpdateQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBCon As SqlConnection = Nothing
                Dim TransFlag As Boolean = False

                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    TransFlag = True
                End If

                Using DbComm As New SqlCommand(UpdateQuery.ToString, DBCon)
                    UpdateQuery = Nothing
                    DbComm.Parameters.AddWithValue("@" + Col, value)

                    Try
                        If TransFlag Then
                            DbComm.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DbComm.ExecuteNonQuery()

                        If TransFlag = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        ' Outside a transaction the error is logged and rethrown, so the cached
                        ' value below is not set.
                        If TransFlag Then
                            'Throw an exception to be catched by Calling Function and rolledback there
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::POS_Outlets.Pos")
                        Throw
                    Finally
                        If TransFlag = False Then
                            DBCon.Dispose()
                        End If
                    End Try

                End Using
            End If

            ' With UpdateDB False only the cached object changes. The cache takes the value only
            ' when it holds this Serial; otherwise it is left as it is.
            If UpdateInternalObj = True Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Pos = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as Pos: a cached object is used only for its own Serial, and a failed write
    ''' outside a transaction is logged and rethrown.
    ''' </summary>
    Public Property Outlet(ByVal Serial As Integer, _
 Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Outlet
            Else
                ' As with Pos, a cache miss loads the row and replaces the cached one. A null
                ' Outlet column reads as 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Outlet
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As StringBuilder = New StringBuilder("Update " & "POS_Outlets" & " set ")
                Dim Col As String = GetColumnName(EnumColumns.Outlet)
                UpdateQuery.Append("[").Append(Col).Append("]=@").Append(Col)
                ' Same statement shape as Pos, for example "Update POS_Outlets set
                ' [Outlet]=@Outlet where Serial=42".
                UpdateQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBCon As SqlConnection = Nothing
                Dim TransFlag As Boolean = False

                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    TransFlag = True
                End If

                Using DbComm As New SqlCommand(UpdateQuery.ToString, DBCon)
                    UpdateQuery = Nothing
                    DbComm.Parameters.AddWithValue("@" + Col, value)

                    Try
                        If TransFlag Then
                            DbComm.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DbComm.ExecuteNonQuery()

                        If TransFlag = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If TransFlag Then
                            'Throw an exception to be catched by Calling Function and rolledback there
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::POS_Outlets.Outlet")
                        Throw
                    Finally
                        If TransFlag = False Then
                            DBCon.Dispose()
                        End If
                    End Try

                End Using
            End If

            ' The cache takes the value only after the update succeeded, or at once when UpdateDB
            ' is False.
            If UpdateInternalObj = True Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Outlet = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as Pos: a cached object is used only for its own Serial, and a failed write
    ''' outside a transaction is logged and rethrown.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, _
 Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Scode
            Else
                ' A null Scode column reads as 0, the same as a stored 0.
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim UpdateQuery As StringBuilder = New StringBuilder("Update " & "POS_Outlets" & " set ")
                Dim Col As String = GetColumnName(EnumColumns.Scode)
                UpdateQuery.Append("[").Append(Col).Append("]=@").Append(Col)
                UpdateQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBCon As SqlConnection = Nothing
                Dim TransFlag As Boolean = False

                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    TransFlag = True
                End If

                Using DbComm As New SqlCommand(UpdateQuery.ToString, DBCon)
                    UpdateQuery = Nothing
                    DbComm.Parameters.AddWithValue("@" + Col, value)

                    Try
                        If TransFlag Then
                            DbComm.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DbComm.ExecuteNonQuery()

                        If TransFlag = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If TransFlag Then
                            'Throw an exception to be catched by Calling Function and rolledback there
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::POS_Outlets.Scode")
                        Throw
                    Finally
                        If TransFlag = False Then
                            DBCon.Dispose()
                        End If
                    End Try

                End Using
            End If

            If UpdateInternalObj = True Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Scode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as Pos: a cached object is used only for its own Serial, and a failed write
    ''' outside a transaction is logged and rethrown.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, _
 Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Servernow
            Else
                ' A null Servernow column reads as the Date default, midnight on 1 January of year
                ' 1.
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date)
            ' SaveData sends no Servernow, so this setter, or UpdateDataTable with Servernow in
            ' its column list, is how a value for it is written here.
            If UpdateDB = True Then
                Dim UpdateQuery As StringBuilder = New StringBuilder("Update " & "POS_Outlets" & " set ")
                Dim Col As String = GetColumnName(EnumColumns.Servernow)
                UpdateQuery.Append("[").Append(Col).Append("]=@").Append(Col)
                UpdateQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim DBCon As SqlConnection = Nothing
                Dim TransFlag As Boolean = False

                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    TransFlag = True
                End If

                Using DbComm As New SqlCommand(UpdateQuery.ToString, DBCon)
                    UpdateQuery = Nothing
                    ' AddWithValue takes the parameter type from the Date value.
                    DbComm.Parameters.AddWithValue("@" + Col, value)

                    Try
                        If TransFlag Then
                            DbComm.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DbComm.ExecuteNonQuery()

                        If TransFlag = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If TransFlag Then
                            'Throw an exception to be catched by Calling Function and rolledback there
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::POS_Outlets.Servernow")
                        Throw
                    Finally
                        If TransFlag = False Then
                            DBCon.Dispose()
                        End If
                    End Try

                End Using
            End If

            If UpdateInternalObj = True Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Servernow = value
                End If
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' Each member except NoColumnName maps to a column of the same name in GetColumnName.
    ''' NoColumnName maps to an empty name, and Getfilters writes no column for a criterion that
    ''' uses it.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Pos
        Outlet
        Scode
        Servernow
        NoColumnName
    End Enum

    ''' <summary>
    ''' A value outside the enum falls to Case Else, and its number is returned as text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Pos
                Return "Pos"
            Case EnumColumns.Outlet
                Return "Outlet"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' One condition of a filter list, written in list order by Getfilters. ConditionType links it
    ''' to what precedes it, and Position adds an opening or closing bracket. ContainsType matters
    ''' only for a Txt value with the Contains operation.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' A plain Object until set. DataType decides how it is cast or passed when the filter is
        ''' written.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub

        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object,
                       ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY entry; IsDesc adds desc after the bracketed column name.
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
    ''' Example: Pos descending then Serial gives " order by [Pos] desc,[Serial]". With
    ''' RandomResults, this becomes " order by [Pos] desc,[Serial],newid()", and with no sort
    ''' columns it is " order by newid() ". Nothing or an empty list without RandomResults gives an
    ''' empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortQuery As New StringBuilder
        With SortQuery
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    Dim col As SortColumn
                    For Each col In SortCols
                        .Append("[").Append(GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc = True, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1) 'remove last chr , from quary builder
                End If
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

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim FilterQuery As New StringBuilder
        If Not IsNothing(Filters) Then
            With FilterQuery
                Dim Writeit As Boolean = True

                For Each Criteria As Criteria In Filters
                    Writeit = True
                    If Criteria.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Criteria.KeyValue) Then
                            ' A range criterion whose RangeInfo is disabled is skipped whole,
                            ' including its And/Or word and any bracket it carries.
                            Writeit = CType(Criteria.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If Writeit = True Then
                        Select Case Criteria.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Criteria.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operation text comes first, and the column, a
                                ' comma and the search parameter follow inside parentheses.
                                .Append(GetOperation(Criteria.Operation)).Append("(")
                        End Select

                        Select Case Criteria.ColName
                            ' A NoColumnName criterion carries only its link word, brackets,
                            ' operation text and value.
                            Case Is <> EnumColumns.NoColumnName
                                .Append(GetColumnName(Criteria.ColName))
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Criteria.Operation))
                        End Select

                        Select Case Criteria.DataType
                            Case EnumDataType.Txt
                                Select Case Criteria.Operation
                                    Case EnumOperation.Contains
                                        ' Txt parameters, like other values, take the numbered
                                        ' @FilterValue names, so one filter list can hold
                                        ' several Txt criteria per column.
                                        .Append(AddFilterParameter(PList, GetSearchQuery(Criteria.KeyValue.ToString, Criteria.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, Criteria.KeyValue.ToString))
                                End Select

                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CType(Criteria.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                .Append(CInt(Criteria.KeyValue))
                            Case EnumDataType.RangeValues
                                If Writeit = True Then
                                    With CType(Criteria.KeyValue, RangeInfo)
                                        ' A range adds two parameters joined by And. For example,
                                        ' with two parameters already in PList, this writes
                                        ' "@FilterValue2 And @FilterValue3".
                                        FilterQuery.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type goes in as a single parameter holding
                                ' KeyValue as it is.
                                .Append(AddFilterParameter(PList, Criteria.KeyValue))
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Criteria.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If

                Next
            End With
        End If
        Return FilterQuery.ToString
    End Function

    Private Function AddFilterParameter(ByVal PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim Name As String = "@FilterValue" & PList.Count
        Dim P As New SqlParameter()
        P.ParameterName = Name
        P.Value = If(IsNothing(Value), DBNull.Value, Value)
        PList.Add(P)
        Return Name
    End Function

    ''' <summary>
    ''' Joins space-separated words with And or Or per ContainsType, but joins words inside a quoted
    ''' phrase with near. Example with And_: "red blue" gives "red And blue". The text "big red" in
    ''' quotes, followed by car, splits into three words and gives the quoted words joined by near,
    ''' then And car. Inside a phrase, no joiner is written when either word is a lone quote mark.
    ''' Empty_ adds no joiner between plain words.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String

        Dim QueryBuilder As StringBuilder = New StringBuilder()
        ' Splitting on spaces drops empty entries, so two spaces in a row give no empty word.
        Dim AllWords() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0

        Dim concatToNextWord As Boolean = False
        With QueryBuilder
            While i < AllWords.Length

                If i <> 0 Then
                    If concatToNextWord Then
                        If AllWords(i - 1) <> """" And AllWords(i) <> """" Then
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

                ' Phrase mode flips once for each word that holds an odd number of quotes.
                If (AllWords(i).Length - AllWords(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If concatToNextWord Then
                        concatToNextWord = False
                    Else
                        concatToNextWord = True
                    End If
                End If
                QueryBuilder.Append(AllWords(i))
                i = i + 1
            End While
        End With
        Return QueryBuilder.ToString()
    End Function

    ''' <summary>
    ''' Removes listed common English words, single letters and single digits, each with at most one
    ''' whitespace character on either side, and puts a space in place of each match. It then
    ''' collapses whitespace runs and trims. Matching ignores case and needs word boundaries, so
    ''' "the" is removed but "theme" stays. Example: "The red car of 2 men" gives "red car men".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String

        Dim noiseWords As String = "\s?\b" & _
            "(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|" & _
            "before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|" & _
            "has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|" & _
            "might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|" & _
            "see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|" & _
            "this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|" & _
            "while|who|will|with|would|you|your" & _
            "|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z" & _
            ")\b\s?"
        Dim strNoise As String = Regex.Replace(s, noiseWords, " ", RegexOptions.IgnoreCase)

        strNoise = Regex.Replace(strNoise, "\s+", " ")

        Return strNoise.Trim()
    End Function

    ''' <summary>
    ''' Set by the first Dispose call, so later calls do nothing more.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cached row is dropped; no connection is kept in a field, since each method
        ' opens and releases its own or borrows the caller's.
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
