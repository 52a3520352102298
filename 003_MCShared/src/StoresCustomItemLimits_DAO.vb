' Reads and writes rows of the StoresCustomItemLimits table, where each row is keyed by an
' identity Serial and holds an item code, a store, minimum, maximum and reorder quantities, and
' Scode. LoadItem reads one row into a StoresCustomItemLimitInfo and normally keeps it in the
' DataObj cache. The per-column properties answer from that cache when it holds the requested
' Serial, and their setters write one column and then patch the cache. GetDataTable turns
' EnumColumns lists, Criteria filters (through Getfilters) and SortColumn lists into one SELECT,
' and the list, filter-delete and per-item helpers all build on it. Every writing method takes an
' optional caller transaction: with one it reuses that open connection and leaves commit, rollback
' and closing to the caller, and without one it opens and disposes its own connection, and the
' batch methods also begin their own transaction.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
''' <summary>
''' Holds no open connection between calls, only the one-row DataObj cache, so an instance can be
''' reused for many unrelated operations.
''' </summary>
Public Class StoresCustomItemLimits_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Both arguments go straight to the base constructor and nothing else is set up, so DataObj
    ''' starts as Nothing and the first property read queries the database.
    ''' </summary>
    Sub New(ByVal ConStr As String, ByVal DBName As String)
        MyBase.New(ConStr, DBName)
    End Sub

#Region "Class Info"

    ''' <summary>
    ''' Plain holder for one row. A field whose column is NULL, or was not selected, keeps its
    ''' default of 0, so a 0 cannot tell a missing value from a stored zero.
    ''' </summary>
    Public Class StoresCustomItemLimitInfo
        Public Serial As Int32
        Public Itemcode As Int32
        Public Store As Int32
        Public Minqty As Decimal
        Public Maxqty As Decimal
        Public Reorderlimit As Decimal
        Public Scode As Int32
    End Class

#End Region

#Region "Item Retrieval"

    ''' <summary>
    ''' One-row cache shared by LoadItem and the column properties. It holds the row last loaded
    ''' with UpdateInternalObj True, or Nothing after a failed load or after Dispose. The getters
    ''' trust it only when its Serial equals the one asked for.
    ''' </summary>
    Private DataObj As StoresCustomItemLimitInfo = Nothing
    ''' <summary>
    ''' Reads one row by Serial into a new object. When no row matches, the object still comes back
    ''' with every field 0, Serial included, so a miss shows as Serial 0 and not as Nothing. Nothing
    ''' means the query threw and the error was logged. With UpdateInternalObj left True, the
    ''' result, even Nothing or an empty object, replaces the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional UpdateInternalObj As Boolean = True) As StoresCustomItemLimitInfo
        Dim DataObj_ As New StoresCustomItemLimitInfo

        Using Con As New SqlConnection(ConStr)
            ' Selects every column so that each field below can be read by name. The table name is
            ' bracketed to quote it as an identifier.
            Using Cmd As New SqlCommand("select * from [" & _
             "StoresCustomItemLimits] where [" & _
             GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)

                ' The Serial is passed as a parameter; the parameter name matches the one written
                ' into the WHERE clause above.
                Cmd.Parameters.AddWithValue("@Serial", Serial)

                Try
                    Con.Open()
                    Dim Dr As SqlDataReader
                    Dr = Cmd.ExecuteReader()
                    ' Only the first returned row is read. With no row, every field, including
                    ' Serial, stays 0.
                    If Dr.Read Then
                        ' Serial is copied from the argument and not from the reader, because the
                        ' WHERE clause already matched it.
                        DataObj_.Serial = Serial
                        ' Each column is checked for DBNull before it is assigned. An unchecked
                        ' NULL would fail the implicit conversion to Int32 or Decimal and send the
                        ' whole load into the Catch, returning Nothing.
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Itemcode))) Then
                            DataObj_.Itemcode = Dr(GetColumnName(EnumColumns.Itemcode))
                        End If
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Store))) Then
                            DataObj_.Store = Dr(GetColumnName(EnumColumns.Store))
                        End If
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Minqty))) Then
                            DataObj_.Minqty = Dr(GetColumnName(EnumColumns.Minqty))
                        End If
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Maxqty))) Then
                            DataObj_.Maxqty = Dr(GetColumnName(EnumColumns.Maxqty))
                        End If
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Reorderlimit))) Then
                            DataObj_.Reorderlimit = Dr(GetColumnName(EnumColumns.Reorderlimit))
                        End If
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Scode))) Then
                            DataObj_.Scode = Dr(GetColumnName(EnumColumns.Scode))
                        End If
                    End If
                    ' The reader and connection are closed here only on the success path; after an
                    ' exception the Using blocks still dispose the command and the connection.
                    Dr.Close()
                    Dr = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: StoresCustomItemLimits.LoadItem")
                    ' A failed read returns Nothing, unlike a missing row, which returns an
                    ' all-zero object.
                    DataObj_ = Nothing
                End Try
            End Using
        End Using

        ' The cache is replaced before the return, so the property getters see this row on their
        ' next call for the same Serial.
        If UpdateInternalObj Then DataObj = DataObj_

        Return DataObj_
    End Function


#End Region

#Region "Save Item"

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial, writing all six
    ''' data columns. On success, Finish receives the row's serial, which is the new identity for an
    ''' insert. On failure it receives 0, with SavedBefore for SQL Server error 2601 (a duplicate
    ''' key in a unique index) and Error_ for anything else. Errors are logged and returned, never
    ''' thrown, even inside a caller's transaction, so that caller must check the result before
    ''' committing.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Itemcode As Int32, ByVal Store As Int32, ByVal Minqty As Decimal, ByVal Maxqty As Decimal, ByVal Reorderlimit As Decimal, ByVal Scode As Int32, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim Res_ As New SaveResult
        Dim Con As SqlConnection = Nothing
        Dim CommitTrans_ As Boolean = False
        ' A caller's transaction supplies a connection that is already open. CommitTrans_ here
        ' only means that a transaction was supplied: this method neither commits it nor closes
        ' its connection.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CommitTrans_ = True
        End If

        Dim sb As New StringBuilder
        If Serial = 0 Then
            ' The insert leaves Serial to the identity and reads @@identity into the output
            ' parameter in the same batch. For example, if the new row gets identity 42, @newcode
            ' comes back as 42 and becomes the returned serial.
            sb.Append("Insert Into StoresCustomItemLimits ([").Append(GetColumnName(EnumColumns.Itemcode)).Append("],[").Append(GetColumnName(EnumColumns.Store)).Append("],[").Append(GetColumnName(EnumColumns.Minqty)).Append("],[").Append(GetColumnName(EnumColumns.Maxqty)).Append("],[").Append(GetColumnName(EnumColumns.Reorderlimit)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("]) Values (@Itemcode,@Store,@Minqty,@Maxqty,@Reorderlimit,@Scode) set @newcode=@@identity")
        Else
            ' The update overwrites all six data columns at once, so any column the caller does
            ' not mean to change must be passed with its current value.
            sb.Append("UPDATE StoresCustomItemLimits SET [").Append(GetColumnName(EnumColumns.Itemcode)).Append("]= @Itemcode,[").Append(GetColumnName(EnumColumns.Store)).Append("]= @Store,[").Append(GetColumnName(EnumColumns.Minqty)).Append("]= @Minqty,[").Append(GetColumnName(EnumColumns.Maxqty)).Append("]= @Maxqty,[").Append(GetColumnName(EnumColumns.Reorderlimit)).Append("]= @Reorderlimit,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode where Serial=@Serial")
        End If
        Using Cmd As New SqlClient.SqlCommand(sb.ToString, Con)
            sb = Nothing
            Cmd.CommandType = CommandType.Text

            With Cmd.Parameters
                ' Every parameter is added for both statements. The insert never refers to
                ' @Serial, and the update never sets @newcode.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Store), Store)
                .AddWithValue("@" & GetColumnName(EnumColumns.Minqty), Minqty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Maxqty), Maxqty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Reorderlimit), Reorderlimit)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)

                ' The output parameter is read back only after an insert.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

            End With

            If CommitTrans_ Then
                ' A command on a connection with an open transaction must be enlisted in that
                ' transaction before it runs.
                Cmd.Transaction = DBTrans
            End If

            Try
                ' Only a connection created here needs opening; a transaction's connection is
                ' already open.
                If Not CommitTrans_ Then Con.Open()

                Cmd.ExecuteNonQuery()

                If Serial = 0 Then
                    ' The output value is read after ExecuteNonQuery, when output parameters have
                    ' been filled.
                    Serial = Cmd.Parameters.Item("@newcode").Value
                End If
                If Not CommitTrans_ Then Con.Close()
                Res_.Finish(Serial, Result.Success, "")
            Catch sqlex As SqlException
                LogError(sqlex, " ::StoresCustomItemLimits.SaveData")
                ' The duplicate-key number is told apart from other SQL errors, so callers can
                ' treat a repeated row differently from a general failure.
                If sqlex.Number = 2601 Then
                    Res_.Finish(0, Result.SavedBefore, "")
                Else
                    Res_.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::StoresCustomItemLimits.SaveData")
                Res_.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed; a caller's connection stays open for
                ' the rest of its transaction.
                If Not CommitTrans_ Then Con.Dispose()
            End Try
        End Using
        Return Res_
    End Function

#End Region

#Region "Delete Item"

    ''' <summary>
    ''' Error_ is 0, so a result variable left at its Nothing default reads as Error_.
    ''' </summary>
    Public Enum EnumDeleteStoresCustomItemLimit
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' Deletes the row with the given Serial. A Serial with no row still counts as Success, since
    ''' the affected-row count is not checked. Without a transaction, a failure is logged and
    ''' returned as Error_. Inside a caller's transaction it is logged and then thrown as a plain
    ''' new Exception, so the detail is only in the log. DeleteSomeItems and UpdateDataTable rely on
    ''' that throw to reach their rollback.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteStoresCustomItemLimit
        ' Nothing converts to the enum's zero member, Error_, until the delete succeeds.
        Dim Res_ As EnumDeleteStoresCustomItemLimit = Nothing
        Dim Con As SqlConnection = Nothing
        Dim CommitTrans_ As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CommitTrans_ = True
        End If

        ' The Serial column name is written literally here, not through GetColumnName.
        Using Cmd As New SqlClient.SqlCommand("DELETE FROM StoresCustomItemLimits WHERE Serial=@Serial", Con)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If CommitTrans_ Then
                    ' Inside a caller's transaction the command only needs enlisting; the
                    ' connection is already open.
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not CommitTrans_ Then Con.Close()
                Res_ = EnumDeleteStoresCustomItemLimit.Success
            Catch ex As Exception
                LogError(ex, " ::StoresCustomItemLimits.DeleteItem")
                If CommitTrans_ Then
                    Throw New Exception
                Else
                    Res_ = EnumDeleteStoresCustomItemLimit.Error_
                End If

            Finally
                If Not CommitTrans_ Then Con.Dispose()
            End Try
        End Using
        Return Res_
    End Function

    ''' <summary>
    ''' Deletes every listed Serial as one unit: all succeed or none do. An empty list commits
    ''' nothing and returns True. When no transaction is passed, one is begun here and stored in the
    ''' ByRef DBTrans for the call, and the caller's variable is set back to Nothing once it is
    ''' committed or rolled back.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Res_ starts False and becomes True only after every delete, and the commit if this
        ' method owns the transaction, has finished.
        Dim Res_ As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim CommitTrans_ As Boolean = False
        ' CommitTrans_ True means that the caller owns the transaction, and with it the commit and
        ' the rollback.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CommitTrans_ = True
        End If
        Try
            Dim Serial As Int32
            If Not CommitTrans_ Then
                Con.Open()
                ' The new transaction is written into the ByRef DBTrans, so each DeleteItem below
                ' enlists in it and throws on failure instead of returning Error_.
                DBTrans = Con.BeginTransaction
            End If
            For Each Serial In Serials
                ' Because DeleteItem always receives a transaction here, a failure arrives as its
                ' thrown exception, and the result check covers any other outcome; both paths lead
                ' to the Catch.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteStoresCustomItemLimit.Success Then Throw New Exception
            Next
            If Not CommitTrans_ Then
                DBTrans.Commit()
                ' The caller's variable is cleared so that a finished transaction is not passed on
                ' to later calls.
                DBTrans = Nothing
                Con.Close()
            End If
            Res_ = True
        Catch ex As Exception
            LogError(ex, " ::StoresCustomItemLimits.DeleteSomeItems")
            Res_ = False
            If CommitTrans_ Then
                ' With a caller's transaction nothing is rolled back here. The failure is rethrown
                ' as a plain Exception, so the caller decides, and the detail is only in the log.
                Throw New Exception
            Else
                ' DBTrans can still be Nothing when Open or BeginTransaction itself failed, so it
                ' is checked before Rollback.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                ' The connection created here is disposed on failure; on success it was closed
                ' after the commit.
                Con.Dispose()
            End If
        End Try
        Return Res_
    End Function

    ''' <summary>
    ''' Selects the Serials that match Filters through GetDataTable, then deletes them with the list
    ''' overload as one unit. It returns False when GetDataTable produced no table, which happens
    ''' when its query failed without a transaction; with a transaction that failure is thrown
    ''' instead. When nothing matches, nothing is deleted and the result is True. A given DBTrans
    ''' carries both the select and the deletes.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res_ As Boolean = False
        Dim Cols_ As New List(Of EnumColumns)
        Cols_.Add(EnumColumns.Serial)
        Dim Serials_ As New List(Of Int32)
        Dim Dr As DataRow
        ' Only Serial is selected. The optional arguments are left at their defaults, so no row
        ' numbering, TOP, sort or grouping applies, and the result is a single table.
        Dim Ds_ As DataSet = GetDataTable(Cols_, Filters, , , , , , DBTrans)
        ' An empty DataSet is how GetDataTable reports a failed query when no transaction is
        ' given.
        If Ds_.Tables.Count = 0 Then Return False
        For Each Dr In Ds_.Tables(0).Rows
            ' Each Serial is read by its column name from the one returned table.
            Serials_.Add(Dr(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials_, DBTrans) Then Res_ = True
        Return Res_
    End Function

#End Region

#Region "Get Data Table"

    ''' <summary>
    ''' Builds and runs one SELECT on StoresCustomItemLimits. Without paging it returns a single
    ''' table, d0, of the requested columns, optionally cut by TOP ResultsCount, sorted, randomised
    ''' and grouped. With RowNumber enabled it wraps the query in a CTE named tbl and returns the
    ''' rows numbered FromValue to ToValue as d0, plus the total count of tbl as d1 in a RowsCount
    ''' column. Query errors are logged. Without a transaction an empty DataSet is returned, and
    ''' with one a new Exception carrying the full error text is thrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
        ByVal Filters As List(Of Criteria), _
        Optional ByVal RowNumber As RangeInfo = Nothing, _
        Optional ByVal ResultsCount As Integer = 0, _
            Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
            Optional ByVal RandomResults As Boolean = False, _
            Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
        Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim sb As New StringBuilder
        Dim PList = New List(Of SqlParameter)

        ' Paging applies only when a RowNumber is given and it is enabled; otherwise the plain
        ' query form is used.
        Dim WithRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable = True Then WithRowNumber = True
        End If

        With sb

            If WithRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In the plain form TOP belongs to this select. In the paged form it goes on the
                ' outer select from tbl instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")

            End If

            For Each Col As EnumColumns In Cols
                ' Every column gets a trailing comma. In the paged form the Row_number column
                ' follows it; otherwise the last comma is removed below.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If WithRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim OrderFound As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", which is cut
                        ' off because "over ( order by " is already written. For example, Minqty
                        ' descending yields " order by [Minqty] desc", of which only "[Minqty]
                        ' desc" is kept.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        OrderFound = False
                    End If
                Else
                    OrderFound = False
                End If
                ' Without sort columns the row number is ordered by serial. EnumColumns has a
                ' member named Serial, so the loop finds it; Cols(0) is used only when a group by
                ' leaves serial out.
                If OrderFound = False Then
                    Dim OrderColumnName_arr() = [Enum].GetNames(GetType(EnumColumns))
                    For k As Integer = 0 To OrderColumnName_arr.Length - 1
                        ' Ordering by Serial is skipped when a group by leaves Serial out, because
                        ' a grouped query cannot order by a column that is not grouped.
                        If OrderColumnName_arr(k).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderFound = True
                            Exit For
                        End If
                    Next
                    ' This fallback needs at least one entry in Cols; with an empty list, Cols(0)
                    ' would throw.
                    If OrderFound = False Then .Append(GetColumnName(Cols(0)))
                End If


                ' The quoted alias is accepted by SQL Server as a column name, and the outer query
                ' filters and orders by RowNumber.
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
                'IF WithRowNumber=False, remove the last ','

            End If
            ' The Serial<>0 condition is always present, so every filter from Getfilters can begin
            ' with its own and or or.
            .Append(" From [StoresCustomItemLimits] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters returns the condition text and, through the ByRef PList, the parameters
            ' that this text names.
            .Append(Getfilters(Filters, PList))

            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Col As EnumColumns In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    ' The trailing comma after the last group-by column is removed.
                    .Remove(.Length - 1, 1)
                End If
            End If

            ' The plain form is sorted here. In the paged form the order is fixed by Row_number
            ' and by "order by RowNumber" below.
            If Not WithRowNumber Then .Append(GetSortQuery(SortColumns, RandomResults))

            If WithRowNumber Then
                .Append(")select ")

                Dim x As String

                ' x keeps a copy of the text so far, from the CTE through ")select ", so it can be
                ' repeated for the count statement.
                x = .ToString

                ' In the paged form TOP cuts the selected page itself, after the RowNumber range
                ' is applied.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' RowNumber.Enable is already known to be True here. BETWEEN includes both ends,
                ' so FromValue 11 and ToValue 20 give up to ten rows.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                .Append(" order by RowNumber")

                ' The CTE is repeated because a CTE is visible only to the statement that defines
                ' it. For example, with Cols Serial and Store and the range 11 to 20, the text
                ' becomes "with tbl as (select Serial,Store,Row_number() over ( order by serial)
                ' as 'RowNumber' From [StoresCustomItemLimits] where Serial<>0 )select  * from tbl
                ' where RowNumber between 11 and 20 order by RowNumber;" followed by the same CTE
                ' and "select  count(*) as RowsCount from tbl".
                .Append(";").Append(x).Append(" count(*) as RowsCount from tbl")
                x = Nothing

            End If

        End With

        Dim Ds As DataSet = New DataSet("D")
        Dim Con As SqlClient.SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            ' No Open is needed: Fill opens and closes a closed connection itself, and a
            ' transaction's connection is already open.
            Con = DBTrans.Connection
        End If

        Using Cmd As New SqlClient.SqlCommand(sb.ToString, Con)
            sb = Nothing

            If PList.Count > 0 Then
                For Each p In PList
                    ' These are the same parameter objects that Getfilters created and named in
                    ' the query text.
                    Cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' A command on a connection with an open transaction must be enlisted in that
            ' transaction.
            If Not IsNothing(DBTrans) Then Cmd.Transaction = DBTrans

            Using SDa As New SqlDataAdapter(Cmd)
                Try
                    SDa.Fill(Ds)
                    For Tbl_Index As Integer = 0 To Ds.Tables.Count - 1
                        ' The tables are renamed to d0, d1 and so on, so callers can find the page
                        ' and the count by name.
                        Ds.Tables(Tbl_Index).TableName = "d" & Tbl_Index
                    Next
                Catch ex As Exception
                    LogError(ex, " ::StoresCustomItemLimits.GetDataTable")
                    ' Inside a transaction the error is thrown so that the caller's batch fails;
                    ' outside one, the empty DataSet is the only sign of failure.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return Ds
    End Function

#End Region

#Region "Update DataTable"

    ''' <summary>
    ''' Writes back the changed rows of Tablex in one transaction: Added rows are inserted, Modified
    ''' rows are updated by PrimaryColumn, Deleted rows go through DeleteItem, and other rows are
    ''' skipped. Every entry in Columns must exist in Tablex. Row states are not accepted here, so
    ''' rows keep their Added or Modified state after success. A transaction begun here is held in
    ''' ByRef DBTrans during the call and set back to Nothing once finished.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), _
                                    ByVal PrimaryColumn As EnumColumns, _
                                    Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean

        ' Two statements are built once from Columns and reused for every row: an insert for Added
        ' rows and an update for Modified rows.
        Dim InsertCmd As New StringBuilder
        InsertCmd.Append("Insert Into StoresCustomItemLimits (")

        Dim Res As Boolean

        Dim UpdateCmd As New StringBuilder
        UpdateCmd.Append("Update StoresCustomItemLimits set ")

        Dim sbParameters As New StringBuilder

        ' For example, Columns Itemcode and Minqty with PrimaryColumn Serial give "Insert Into
        ' StoresCustomItemLimits ([Itemcode],[Minqty]) values (@Itemcode,@Minqty); set
        ' @newcode=@@identity" and "Update StoresCustomItemLimits set
        ' Itemcode=@Itemcode,Minqty=@Minqty where Serial=@Serial".
        For Each Column As EnumColumns In Columns
            InsertCmd.Append("[").Append(GetColumnName(Column)).Append("]").Append(",")

            ' The comma is written before every parameter except the first, so the values list
            ' needs no trimming.
            If sbParameters.Length <> 0 Then sbParameters.Append(",")

            sbParameters.Append("@").Append(GetColumnName(Column))

            UpdateCmd.Append(GetColumnName(Column)).Append("=@").Append(GetColumnName(Column)).Append(",")
        Next

        ' The trailing comma after the last insert column is removed before the values list is
        ' added.
        InsertCmd.Remove(InsertCmd.Length - 1, 1)
        InsertCmd.Append(") values (").Append(sbParameters.ToString).Append("); set @newcode=@@identity")
        sbParameters = Nothing

        UpdateCmd.Remove(UpdateCmd.Length - 1, 1)
        ' The update is keyed by PrimaryColumn, whose value comes from each row and is added as a
        ' parameter only for updates.
        UpdateCmd.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Con As SqlConnection = Nothing
        Dim CommitTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CommitTrans = True
        End If

        ' A single command is reused for every row, with its text and parameters reset per row.
        Using cmd As New SqlCommand("", Con)
            Try
                If Not CommitTrans Then
                    Con.Open()
                    ' The new transaction goes into the ByRef DBTrans, so the DeleteItem calls
                    ' below enlist in it.
                    DBTrans = Con.BeginTransaction
                End If
                ' The command is enlisted once; every row then runs in the same transaction.
                cmd.Transaction = DBTrans
                Dim Dr As DataRow
                For Each Dr In Tablex.Rows
                    Select Case Dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Dr.RowState = DataRowState.Added Then
                                cmd.CommandText = InsertCmd.ToString
                            Else
                                cmd.CommandText = UpdateCmd.ToString
                            End If

                            With cmd.Parameters

                                ' The parameters of the previous row are cleared first; otherwise
                                ' adding the same names again would clash.
                                .Clear()
                                Dim Column As EnumColumns
                                For Each Column In Columns

                                    ' Each value is taken from the row's current version by column
                                    ' name, so every listed column must exist in Tablex.
                                    .AddWithValue("@" & GetColumnName(Column), Dr(GetColumnName(Column)))
                                Next
                                If Dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key is added only for an update; the insert takes
                                    ' @newcode as an output parameter instead.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With


                            cmd.ExecuteNonQuery()
                            If Dr.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column,
                                ' whatever PrimaryColumn is, so Tablex needs a Serial column when
                                ' it has Added rows.
                                Dr(GetColumnName(EnumColumns.Serial)) = cmd.Parameters.Item("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes
                            ' from the Original version; DeleteItem takes a serial whatever
                            ' PrimaryColumn is. DeleteItem throws here on failure, which rolls
                            ' the whole table back.
                            Me.DeleteItem(Dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not CommitTrans Then
                    ' Only a transaction begun here is committed, after every row has been
                    ' written.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                Res = True
            Catch ex As Exception
                LogError(ex, " ::StoresCustomItemLimits.UpdateDataTable")
                Res = False
                If CommitTrans = True Then
                    ' With a caller's transaction the failure is rethrown as a plain Exception and
                    ' the rollback is left to the caller; the detail is only in the log.
                    Throw New Exception
                Else
                    ' DBTrans can be Nothing when Open or BeginTransaction failed, so it is
                    ' checked before Rollback.
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function

#End Region

#Region " Get List DataObj"
    ''' <summary>
    ''' Runs GetDataTable with random ordering off and no transaction, then maps table d0 into info
    ''' objects, filling only the fields whose columns are in Cols. Any failure, including a query
    ''' that returned no table, gives Nothing rather than an empty list. When paging is on, the
    ''' RowsCount table is not read.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), _
       ByVal Filters As List(Of Criteria), _
       Optional ByVal RowNumber As RangeInfo = Nothing, _
       Optional ByVal ResultsCount As Integer = 0, _
           Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
           Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of StoresCustomItemLimitInfo)

        Dim ResultsList_ As New List(Of StoresCustomItemLimitInfo)
        Try
            ' Tables(0) throws when GetDataTable returned an empty DataSet after a failed query,
            ' and the Catch turns that into Nothing.
            For Each DRow As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim DataObj_ As New StoresCustomItemLimitInfo
                ' The mapping follows Cols, so an extra RowNumber column in a paged result is
                ' ignored, and fields outside Cols stay 0.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            ' A NULL value leaves the field at its default of 0 instead of failing
                            ' the conversion.
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Serial = DRow(GetColumnName(Col))
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Itemcode = DRow(GetColumnName(Col))
                        Case EnumColumns.Store
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Store = DRow(GetColumnName(Col))
                        Case EnumColumns.Minqty
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Minqty = DRow(GetColumnName(Col))
                        Case EnumColumns.Maxqty
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Maxqty = DRow(GetColumnName(Col))
                        Case EnumColumns.Reorderlimit
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Reorderlimit = DRow(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(DRow(GetColumnName(Col))) Then DataObj_.Scode = DRow(GetColumnName(Col))
                    End Select
                Next
                ' One object is added per returned row, in the order the query returned them.
                ResultsList_.Add(DataObj_)

            Next
        Catch ex As Exception
            LogError(ex, " :: StoresCustomItemLimits.GetListDataObj")
            ResultsList_ = Nothing
        End Try
        Return ResultsList_

    End Function
#End Region

#Region "Get Object"

    ''' <summary>
    ''' Only builds an object from its arguments; nothing is read or written, and the DataObj cache
    ''' is left unchanged.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Int32, ByVal Itemcode As Int32, ByVal Store As Int32, ByVal Minqty As Decimal, ByVal Maxqty As Decimal, ByVal Reorderlimit As Decimal, ByVal Scode As Int32) As StoresCustomItemLimitInfo
        Dim DataObj_ As New StoresCustomItemLimitInfo
        With DataObj_
            .Serial = Serial
            .Itemcode = Itemcode
            .Store = Store
            .Minqty = Minqty
            .Maxqty = Maxqty
            .Reorderlimit = Reorderlimit
            .Scode = Scode
        End With
        Return DataObj_
    End Function

#End Region

#Region "Public properties"

    ''' <summary>
    ''' While DataObj holds the object of this Serial, the getter answers from it; otherwise Serial
    ''' is loaded. The setter writes the column of the given Serial unless UpdateDB is False, then
    ''' updates the cache unless UpdateInternalObj is False, and only when the cache holds this
    ''' Serial. Inside a caller's transaction a failed write is thrown
    ''' on as a new Exception before logging; without one it is logged and then thrown, and the
    ''' cache is left as it was.
    ''' </summary>
    Public Property Itemcode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' The cache is used without rereading, so a change made through SaveData or
            ' UpdateDataTable, which do not touch DataObj, is not seen while DataObj holds this
            ' Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                ' LoadItem runs with UpdateInternalObj True, so this read also replaces the cache
                ' with the row for Serial. CheckLoaded receives that result and the requested
                ' Serial before the field is read.
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If

        End Get
        Set(ByVal Value As Int32)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Itemcode)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                ' Serial is an Int32 and is appended as a literal, while Value goes through a
                ' parameter. For example, Serial 7 gives "Update StoresCustomItemLimits set
                ' [Itemcode]=@Itemcode where Serial=7".
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                ' An update that matches no row still succeeds, so setting a field for a missing
                ' Serial raises no error.
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            ' With a caller's transaction the connection is already open, so the
                            ' command is only enlisted.
                            Cmd.Transaction = DBTrans

                        End If
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Itemcode")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        ' Only a connection created in this setter is disposed; a caller's
                        ' transaction connection stays open.
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' The cache is patched after the write, so a failed write, which throws, leaves it
                ' unchanged.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = Value
            End If

        End Set
    End Property

    ''' <summary>
    ''' Follows the same read, write and cache rules as Itemcode, applied to the Store column.
    ''' </summary>
    Public Property Store(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Store
            Else
                ' A cache miss loads the full row and replaces the cache, so a following getter
                ' for another column of the same Serial is answered from memory.
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Store
            End If

        End Get
        Set(ByVal Value As Int32)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Store)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                ' The Serial literal and the Store value parameter are built the same way as in
                ' the Itemcode setter.
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            Cmd.Transaction = DBTrans

                        End If
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the exception is wrapped and rethrown
                        ' before logging; otherwise it is logged first and then thrown.
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Store")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' With UpdateDB False this step alone changes the cached value, and the database
                ' is left as it was.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Store = Value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Follows the same read, write and cache rules as Itemcode, applied to the Decimal Minqty
    ''' column.
    ''' </summary>
    Public Property Minqty(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Minqty
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Minqty
            End If

        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Minqty)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    ' AddWithValue infers the parameter type from the Decimal value.
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            Cmd.Transaction = DBTrans

                        End If
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Minqty")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' The cached Minqty changes only when the cache holds this Serial; a cache holding
                ' another row is left alone.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Minqty = Value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Follows the same read, write and cache rules as Itemcode, applied to the Decimal Maxqty
    ''' column.
    ''' </summary>
    Public Property Maxqty(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Maxqty
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Maxqty
            End If

        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Maxqty)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            Cmd.Transaction = DBTrans

                        End If
                        ' The write runs on its own connection unless a transaction is given, so
                        ' without one it commits immediately.
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Maxqty")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' The cache is patched only when UpdateInternalObj is True and the cache holds
                ' this Serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Maxqty = Value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Follows the same read, write and cache rules as Itemcode, applied to the Decimal
    ''' Reorderlimit column.
    ''' </summary>
    Public Property Reorderlimit(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Reorderlimit
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Reorderlimit
            End If

        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Reorderlimit)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            Cmd.Transaction = DBTrans

                        End If
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        ' In both branches the new exception carries the original as its inner
                        ' exception.
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Reorderlimit")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' The cached Reorderlimit follows the value just written, or the value alone when
                ' UpdateDB is False.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Reorderlimit = Value
            End If

        End Set
    End Property


    ''' <summary>
    ''' Follows the same read, write and cache rules as Itemcode, applied to the Scode column.
    ''' </summary>
    Public Property Scode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Scode
            End If

        End Get
        Set(ByVal Value As Int32)
            If UpdateDB Then
                Dim Col_ As String = GetColumnName(EnumColumns.Scode)
                Dim sb As New System.Text.StringBuilder
                sb.Append("Update StoresCustomItemLimits set ")
                sb.Append("[").Append(Col_).Append("]=@").Append(Col_).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim CommitTrans_ As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CommitTrans_ = True
                End If
                Using Cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col_, Value)

                    Try
                        If Not CommitTrans_ Then
                            Con.Open()
                        Else
                            Cmd.Transaction = DBTrans

                        End If
                        Cmd.ExecuteNonQuery()
                        If Not CommitTrans_ Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the wrapped exception is thrown before
                        ' logging, and the caller handles the rollback.
                        If CommitTrans_ Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::StoresCustomItemLimits.Scode")
                        Throw New Exception(ex.Message, ex)

                    Finally
                        If Not CommitTrans_ Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                ' The cached Scode changes only when the cache holds this Serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
            End If

        End Set
    End Property


#End Region

#Region "Enum Columns"

    ''' <summary>
    ''' Its members name the table's columns and drive the SQL text and the mapping in
    ''' GetListDataObj; NoColumnName lets a Criteria carry no column at all.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Itemcode
        Store
        Minqty
        Maxqty
        Reorderlimit
        Scode
        ''' <summary>
        ''' GetColumnName turns this member into an empty string, and Getfilters writes no column
        ''' for it.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Maps each member to its SQL column name. NoColumnName gives an empty string, and a number
    ''' cast to the enum without a matching member falls through to ToString, which yields that
    ''' number.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Minqty
                Return "Minqty"
            Case EnumColumns.Maxqty
                Return "Maxqty"
            Case EnumColumns.Reorderlimit
                Return "Reorderlimit"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.NoColumnName
                Return ""
        End Select
        Return Col.ToString
    End Function

#End Region

#Region "Criteria Class"

    ''' <summary>
    ''' One WHERE condition read by Getfilters. The parameterless constructor leaves the enum fields
    ''' at their zero value and KeyValue as a bare Object.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' What KeyValue holds depends on DataType. Getfilters casts it to RangeInfo for
        ''' RangeValues, passes it to GetSerialsStrFromList for ListOfInteger, to CInt for Int, and
        ''' to ToString for Txt.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' This field is read only when the operation is Contains, where it chooses how
        ''' GetSearchQuery joins the search words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Sub New()
        End Sub
        ''' <summary>
        ''' Define the condition to be used in LoadAllItems, GetCountOfItems, and GetSearchResults subs.
        ''' </summary>
        ''' <param name="Column">StoresCustomItemLimits column to be filtered</param>
        ''' <param name="DataType_">datatype of column to be filtered</param>
        ''' <param name="Value">The condition value</param>
        ''' <param name="Operation_">Condition operation</param>
        ''' <param name="ConditionPosition">Whether this condition comes after "And" or "Or or "First Condition"</param>
        ''' <param name="CondType">Use Open or Close Bracket to enable getting conditions surrounded in parentheses:e.g. Where..and(... or ..)</param>
        ''' <param name="ContainsSearchType">If the condition operation is "Contains", then whether search condition is "And" or "Or"</param>
        ''' <remarks></remarks>
        Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, _
                ByVal Value As Object, ByVal Operation_ As EnumOperation, _
                Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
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

#End Region

#Region "Sort Columns Class"

    ''' <summary>
    ''' One ORDER BY entry; IsDesc adds desc, and the default order is ascending.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class

#End Region

#Region "Get Filters Queries"

    ''' <summary>
    ''' Returns text starting with " order by " when sort columns are given or RandomResults is set,
    ''' and an empty string otherwise. After sort columns, newid() only breaks ties at random; on
    ''' its own it shuffles all rows. For example, Store ascending and Minqty descending with
    ''' RandomResults give " order by [Store],[Minqty] desc,newid()".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        With sb
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each SortCol As SortColumn In SortCols
                        ' Each column gets a trailing comma, and the last one is removed after the
                        ' loop.
                        .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' A non-empty builder means that " order by " has already been written, so newid()
                ' is joined with a comma.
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
    ''' Builds the WHERE tail. Each written filter becomes [and|or] [(] [Contains operator(] column
    ''' operator value [)] [)], in list order, and only the caller keeps the brackets balanced. Other
    ''' values go through parameters named after the column and numbered by the list, so a column can
    ''' carry several filters. Int values and integer lists are written as literals.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As New StringBuilder()
        With sb
            If Not IsNothing(Filters) Then

                Dim IncludeCondition As Boolean = True
                For Each Fl As Criteria In Filters
                    IncludeCondition = True
                    ' A RangeValues filter whose RangeInfo is not enabled is dropped completely,
                    ' together with its joiner and brackets.
                    If Fl.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Fl.KeyValue) Then

                            If (CType(Fl.KeyValue, RangeInfo).Enable = False) Then IncludeCondition = False
                        End If

                    End If

                    If IncludeCondition Then 'because we have a range that is not enabled
                        Select Case Fl.ConditionType
                            Case EnumCondition_And_Or.And_
                                ' The joiner comes first, linking this condition to the Serial<>0
                                ' condition or to the filter before it.
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no joiner.
                            Case EnumCondition_And_Or.Empty_
                        End Select


                        Select Case Fl.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                            ' A CloseBracket writes its ")" at the end of the condition, not here.
                            Case EnumConditionPosition.CloseBracket
                        End Select
                        Select Case Fl.Operation
                            Case EnumOperation.Contains
                                ' Contains wraps the column and the value as a function call: the
                                ' operator text, "(", the column, a comma, the value and ")".
                                .Append(GetOperation(Fl.Operation)).Append("(")
                        End Select
                        Select Case Fl.ColName
                            ' NoColumnName writes no column, so the condition consists only of the
                            ' pieces around it.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Fl.ColName))
                        End Select
                        Select Case Fl.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator.
                            Case EnumOperation.NO_Operation
                                'no need for operation or value
                            Case Else
                                .Append(GetOperation(Fl.Operation))
                        End Select

                        Select Case Fl.DataType
                            Case EnumDataType.Txt
                                ' The name is the column's followed by the parameter's place in
                                ' the list, so two Txt filters on one column get two names.
                                Dim TxtParamName As String = "@" & GetColumnName(Fl.ColName) & PList.Count
                                Select Case Fl.Operation
                                    Case EnumOperation.Contains
                                        ' For Contains, GetSearchQuery joins the words of the
                                        ' search text into one expression, which is passed as a
                                        ' single parameter value.
                                        PList.Add(New SqlParameter(TxtParamName, GetSearchQuery(Fl.KeyValue.ToString, Fl.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(TxtParamName, Fl.KeyValue.ToString))
                                End Select

                                .Append(TxtParamName)
                            Case EnumDataType.ListOfInteger
                                ' A list of integers is written into the SQL as literal text,
                                ' built by GetSerialsStrFromList.
                                .Append(GetSerialsStrFromList(Fl.KeyValue))
                            Case EnumDataType.Int
                                ' CInt writes the value as a literal number; a KeyValue that
                                ' cannot be converted throws here and aborts the whole query.
                                .Append(CInt(Fl.KeyValue))
                            Case EnumDataType.RangeValues
                                If IncludeCondition Then 'because range must be mentioned in the where condition
                                    With CType(Fl.KeyValue, RangeInfo)
                                        ' Both range parameters are numbered by the current count.
                                        ' For example, with two parameters already in PList, a
                                        ' range on Minqty gets @Minqty2 and @Minqty3 and is
                                        ' written as "@Minqty2 And @Minqty3".
                                        PList.Add(New SqlParameter("@" & GetColumnName(Fl.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Fl.ColName) & PList.Count, .ToValue))
                                        sb.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If

                            ' No_DATA writes no value and adds no parameter.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type goes through a numbered parameter that holds
                                ' KeyValue as given.
                                PList.Add(New SqlParameter("@" & GetColumnName(Fl.ColName) & PList.Count, Fl.KeyValue))
                                .Append(PList(PList.Count - 1).ParameterName)
                        End Select

                        Select Case Fl.Operation
                            Case EnumOperation.Contains
                                ' This closes the parenthesis opened after the Contains operator.
                                .Append(")")
                        End Select
                        Select Case Fl.Position
                            Case EnumConditionPosition.CloseBracket
                                ' The closing bracket comes after the whole condition, matching an
                                ' earlier OpenBracket filter.
                                .Append(")")
                        End Select
                    End If
                Next
            End If
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Joins the space-separated words with And or Or according to ContainsType. Words inside a
    ''' double-quoted phrase are joined with " near " instead. Example: red "big box" blue with And_
    ''' gives red And "big near box" And blue. Any word containing an odd number of quotes toggles the
    ''' phrase state, and a word that is only a quote gets no near on either side. Empty_ joins words
    ''' with nothing between them, and the empty words of consecutive spaces are dropped.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim i, c As Integer
        Dim sb As New StringBuilder
        ' Splitting with RemoveEmptyEntries drops the empty words between repeated spaces.
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        i = 0
        c = 0

        With sb
            For i = 0 To Words.Length - 1

                If i <> 0 Then

                    ' c is 1 while inside a quoted phrase, where words are joined with near and
                    ' not with the And or Or joiner.
                    If c > 0 Then
                        ' A bare quote word on either side gets no near, so a phrase written with
                        ' spaced quotes still joins only real words.
                        If Not Words(i - 1) = """" And Not Words(i) = """" Then .Append(" near ")
                    Else

                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                    End If


                End If


                ' The quote count is the drop in length after the quotes are removed. For example,
                ' "big has one quote, which is odd, so c turns to 1; box" also has one, so c turns
                ' back to 0.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If c > 0 Then
                        c = 0
                    Else
                        c = 1
                    End If
                End If
                ' Each word is appended as written, quotes included, after its joiner.
                sb.Append(Words(i))
            Next
        End With

        Return sb.ToString
    End Function
    ''' <summary>
    ''' Removes the listed words, including the single letters and the digits 0 to 9,
    ''' case-insensitively and as whole words, then collapses whitespace. Example: "The box of 5
    ''' bolts" becomes "box bolts".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' The optional \s? on each side lets a match take one neighbouring space, and the
        ' replacement puts a single space back. The \b anchors restrict matches to whole words, so
        ' "an" inside "and" is not removed.
        Dim noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|" + _
                                     "at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|" + _
                                     "do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|" + _
                                     "how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|" + _
                                     "never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|" + _
                                     "so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|" + _
                                     "those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|" + _
                                     "which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|" + _
                                     "s|t|u|v|w|x|y|z)\b\s?"

        Dim tmp As String = Regex.Replace(s, noiseWords, " ", RegexOptions.IgnoreCase) 'remove all noise words 
        tmp = Regex.Replace(tmp, "\s+", " ") 'remove multiple whitespace and replace with a single space

        Return tmp.Trim 'trim and return
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Later calls after Dispose skip the cleanup; the method itself still runs.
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
    ''' Returns the limit rows of one item across all stores, leaving out the Itemcode column
    ''' itself. Because no transaction is passed, a failed query leaves GetDataTable with an empty
    ''' DataSet, and Tables(0) then throws to the caller.
    ''' </summary>
    Public Function GetItemLimitsOverAllStores(ByVal ItemCode_ As Int32) As DataTable
        Dim Cols_ As New List(Of EnumColumns)
        Cols_.Add(EnumColumns.Serial)
        Cols_.Add(EnumColumns.Store)
        Cols_.Add(EnumColumns.Minqty)
        Cols_.Add(EnumColumns.Maxqty)
        Cols_.Add(EnumColumns.Reorderlimit)
        Cols_.Add(EnumColumns.Scode)

        Dim Filters_ As New List(Of Criteria)
        ' The Int data type makes Getfilters write the item code as a literal number after the
        ' Equal operator.
        Filters_.Add(New Criteria(EnumColumns.Itemcode, EnumDataType.Int, ItemCode_, EnumOperation.Equal))
        Return Me.GetDataTable(Cols_, Filters_).Tables(0)

    End Function

    ''' <summary>
    ''' Deletes an item's limit rows inside the caller's transaction, for all stores when
    ''' UserBranch_ is 0, or otherwise only for stores whose branch equals UserBranch_, found
    ''' through a subquery on stores. There is no Try, so any error reaches the caller, who owns the
    ''' rollback. DBTrans_ must be given, because its connection is used directly.
    ''' </summary>
    Public Sub DeleteItemStoresLimitSetup_InTrans_NoExeptionHandling(ByVal ItemCode_ As Int32, _
                                                                     ByVal UserBranch_ As Int32, _
                                                                     ByVal DBTrans_ As SqlTransaction)
        Using cmd As New SqlCommand("delete from StoresCustomItemLimits where itemcode=@itemcode" & _
                                    IIf(UserBranch_ = 0, "", " and store in (select serial from stores where branch=@branch)"), _
                                     DBTrans_.Connection, DBTrans_)
            With cmd.Parameters
                .AddWithValue("@itemcode", ItemCode_)
                ' @branch is added only when the subquery that names it is part of the statement.
                If UserBranch_ <> 0 Then .AddWithValue("@branch", UserBranch_)
            End With
            cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
