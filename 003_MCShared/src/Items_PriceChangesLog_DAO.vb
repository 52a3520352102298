' Reads and writes rows of the Items_PriceChangesLog table through SqlClient, keyed by the integer
' Serial column. LoadItem fills a one-row cache that the per-column properties read, and the
' property setters write one column and then patch that cache. SaveData inserts or updates a row,
' DeleteItem and DeleteSomeItems remove rows, UpdateDataTable applies a DataTable's row states,
' and GetDataTable builds filtered, sorted, grouped or paged SELECT text from EnumColumns,
' Criteria and SortColumn objects. The write methods take an optional SqlTransaction: given one,
' they use its connection without opening or closing it; without one, they open and close their
' own.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' An instance holds at most one cached row in DataObj. A property read for a different Serial
''' replaces it through LoadItem, so reads that alternate between two Serials go to the database
''' each time.
''' </summary>
Public Class Items_PriceChangesLog_DAO
    Inherits SoftexDAO
    Implements IDisposable


#Region "Internal OBJ"
    ''' <summary>
    ''' Cache read by the field properties. LoadItem sets it, the property setters change it, and
    ''' Dispose clears it.
    ''' </summary>
    Private DataObj As Items_PriceChangesLogInfo = Nothing
#End Region

#Region "Constructor"
    ''' <summary>
    ''' Both values go to the SoftexDAO base constructor; the methods below open their connections
    ''' from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#End Region

#Region "Class OBJs"
    ''' <summary>
    ''' One row of the table as plain public fields. Columns that are NULL in the database, or not
    ''' selected by GetListDataObj, keep the type defaults (0, 0D, DateTime.MinValue), so once
    ''' loaded a 0 cannot be told apart from NULL.
    ''' </summary>
    Public Class Items_PriceChangesLogInfo
        Public Serial As Int32
        Public Itemcode As Int32
        Public FieldType As Int32
        Public Servernowx As Int32
        Public Originalfieldvalue As Decimal
        Public Newfieldvalue As Decimal
        Public Scode As Int32
        Public Servernow As DateTime
    End Class
#End Region

#Region "LoadItem"
    ''' <summary>
    ''' Opens its own connection, reads the row whose Serial matches and copies every column into a
    ''' new object. If no row matches, the object is still returned, with Serial left at 0 rather
    ''' than the requested value and every other field at its default. If anything throws, the error
    ''' is logged and Nothing is returned. With UpdateInternalObj True, whichever of these results
    ''' comes back also replaces the cache, so a failed load clears it.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As Items_PriceChangesLogInfo
        Dim DataObj As New Items_PriceChangesLogInfo
        Using DBCon As New SqlConnection(ConStr)
            ' select * is read by column name below, so other columns in the table and their order
            ' do not affect the result; Serial is sent as a parameter.
            Using DBCmd As New SqlCommand("select * from [Items_PriceChangesLog] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", DBCon)
                DBCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    DBCon.Open()
                    Dim Reader = DBCmd.ExecuteReader
                    If Reader.Read Then
                        ' Serial comes from the argument, not the reader, and it is set only when
                        ' a row was found, so a miss leaves it at 0.
                        DataObj.Serial = Serial
                        ' Each column is checked for DBNull first, because CInt, CDec and CDate
                        ' throw on DBNull; a NULL column keeps its default.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Itemcode))) Then
                            DataObj.Itemcode = CInt(Reader(GetColumnName(EnumColumns.Itemcode)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.FieldType))) Then
                            DataObj.FieldType = CInt(Reader(GetColumnName(EnumColumns.FieldType)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernowx))) Then
                            DataObj.Servernowx = CInt(Reader(GetColumnName(EnumColumns.Servernowx)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Originalfieldvalue))) Then
                            DataObj.Originalfieldvalue = CDec(Reader(GetColumnName(EnumColumns.Originalfieldvalue)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Newfieldvalue))) Then
                            DataObj.Newfieldvalue = CDec(Reader(GetColumnName(EnumColumns.Newfieldvalue)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then
                            DataObj.Scode = CInt(Reader(GetColumnName(EnumColumns.Scode)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then
                            DataObj.Servernow = CDate(Reader(GetColumnName(EnumColumns.Servernow)))
                        End If
                    End If
                    Reader.Close()
                    Reader = Nothing
                    DBCon.Close()
                Catch ex As Exception
                    LogError(ex, " :: Items_PriceChangesLog.LoadItem")
                    ' On failure the result is Nothing, not an empty object; the property getters
                    ' hand it to CheckLoaded, and any other caller has to test for Nothing before
                    ' reading fields.
                    DataObj = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then
            ' The cache takes the same reference that is returned, so changes a caller makes to
            ' the returned object also change what the property getters return for that Serial.
            Me.DataObj = DataObj
        End If
        Return DataObj
    End Function
#End Region

#Region "SaveData"
    ''' <summary>
    ''' Serial 0 inserts a new row and any other value updates the row with that Serial. Only
    ''' Itemcode, FieldType, Originalfieldvalue, Newfieldvalue and Scode are written; neither
    ''' statement sets Servernowx or Servernow. Errors inside the Try are logged and reported
    ''' through the SaveResult rather than thrown, even when a caller's transaction is passed, so
    ''' that caller has to check the result before committing. The cache is not touched, so a cached
    ''' copy of the same Serial keeps its old values.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Itemcode As Int32, ByVal FieldType As Int32, ByVal Originalfieldvalue As Decimal, ByVal Newfieldvalue As Decimal, ByVal Scode As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim ResultObj As New SaveResult
        'Connection of the database
        Dim DBCon As SqlConnection = Nothing
        'Specifiy that the connection will be created not pass'd
        Dim IsInnerConnection As Boolean = False
        'check that the connection is already created or not
        If IsNothing(DBTrans) Then
            ' Without a transaction a fresh connection is created here, opened only inside the Try
            ' and disposed in the Finally.
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            ' IsInnerConnection True means the connection belongs to the caller's transaction:
            ' this method neither opens, closes nor disposes it.
            IsInnerConnection = True
        End If
        'The qurey of insertion
        'Create String Builder Object
        Dim SQLStr As New StringBuilder
        'If the record is NEW
        If Serial = 0 Then
            ' set @newcode=@@identity copies the identity value the insert produced in this
            ' session into the output parameter, which is read back below as the new Serial.
            SQLStr.Append("Insert Into Items_PriceChangesLog ([").Append(GetColumnName(EnumColumns.Itemcode)).Append("],[").Append(GetColumnName(EnumColumns.FieldType)).Append("],[").Append(GetColumnName(EnumColumns.Originalfieldvalue)).Append("],[").Append(GetColumnName(EnumColumns.Newfieldvalue)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("]) Values (@Itemcode,@FieldType,@Originalfieldvalue,@Newfieldvalue,@Scode) set @newcode=@@identity")
        Else
            'UPDATE record
            SQLStr.Append("UPDATE Items_PriceChangesLog SET [").Append(GetColumnName(EnumColumns.Itemcode)).Append("]= @Itemcode,[").Append(GetColumnName(EnumColumns.FieldType)).Append("]= @FieldType,[").Append(GetColumnName(EnumColumns.Originalfieldvalue)).Append("]= @Originalfieldvalue,[").Append(GetColumnName(EnumColumns.Newfieldvalue)).Append("]= @Newfieldvalue,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode where Serial=@Serial")
        End If
        'Send Command from sqlComm Obj Include the Query, Database Connection
        Using DBCmd As New SqlCommand(SQLStr.ToString, DBCon)
            'ReleaseString Builder Object
            SQLStr = Nothing
            'Specifiy that it is Sql Statment
            DBCmd.CommandType = CommandType.Text
            ' Both statements receive the same parameters: the insert text never names @Serial and
            ' the update text never names @newcode, and each uses only the names it contains.
            With DBCmd.Parameters
                'Add Parameter and its Value
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                ' These names are built from GetColumnName while the SQL text above hard-codes
                ' @Itemcode, @FieldType and the rest, so the two only match while GetColumnName
                ' returns exactly those names.
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.FieldType), FieldType)
                .AddWithValue("@" & GetColumnName(EnumColumns.Originalfieldvalue), Originalfieldvalue)
                .AddWithValue("@" & GetColumnName(EnumColumns.Newfieldvalue), Newfieldvalue)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                'Add Parameter to return it from the SQL statment to serve it for last insert identification
                .Add("@newcode", System.Data.SqlDbType.Int).Direction = Data.ParameterDirection.Output
            End With
            ' SqlClient requires a command on a connection with an open local transaction to carry
            ' that transaction; otherwise ExecuteNonQuery throws InvalidOperationException.
            If IsInnerConnection Then
                'Assign Transaction
                DBCmd.Transaction = DBTrans
            End If
            Try
                'Open Connection
                If Not IsInnerConnection Then DBCon.Open()
                'Execute the Query
                DBCmd.ExecuteNonQuery()
                'Check if it is new so i can get the returned Identity Code
                If Serial = 0 Then Serial = CInt(DBCmd.Parameters("@newcode").Value)
                'Close Connection

                If Not IsInnerConnection Then DBCon.Close()
                ' Success is reported whenever ExecuteNonQuery does not throw. The affected-row
                ' count is not read, so updating a Serial that has no row still returns Success
                ' with that Serial. After an insert, Serial holds the new identity.
                ResultObj.Finish(Serial, Result.Success, "")

            Catch S_Exception As SqlException  ' Validate SQL duplicate key violation (Error 2601)
                ' The exception is logged and swallowed even inside a caller's transaction; the
                ' failure shows only in the result's Result value and its serial of 0.
                LogError(S_Exception, " ::Items_PriceChangesLog.SaveData")
                ' Only this number maps to SavedBefore; every other SqlException, like any other
                ' exception caught below, gives Error_.
                If S_Exception.Number = 2601 Then ' ******* it's a duplicate key (Duplicate Entity)
                    ResultObj.Finish(0, Result.SavedBefore, "")
                Else
                    ResultObj.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Items_PriceChangesLog.SaveData")
                ResultObj.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; a borrowed one stays with the
                ' transaction's owner, also after a failure.
                If Not IsInnerConnection Then DBCon.Dispose()
            End Try
        End Using
        Return ResultObj
    End Function
#End Region

#Region "DeleteItem"
    ''' <summary>
    ''' Error_ is only ever returned when DeleteItem used its own connection, because inside a
    ''' caller's transaction a failure throws instead.
    ''' </summary>
    Public Enum EnumDeleteItems_PriceChangesLog
        Error_
        Success
    End Enum
    ''' <summary>
    ''' Deletes by Serial using a hard-coded column name. The affected-row count is ignored, so
    ''' deleting a Serial that has no row still returns Success.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteItems_PriceChangesLog
        Dim ResultValue As EnumDeleteItems_PriceChangesLog
        'Connection of the database
        Dim DBCon As SqlConnection = Nothing
        'Specifiy that the connection will be created not pass'd
        Dim IsInnerConnection As Boolean = False
        'check that the connection is already created or not
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            IsInnerConnection = True
        End If
        'The query of delete
        Using DBCmd As New SqlCommand("DELETE FROM " &
                                      "Items_PriceChangesLog " &
                                      "WHERE " &
                                      "Serial=@Serial", DBCon)
            'Specifiy that it is Sql Statment
            DBCmd.CommandType = CommandType.Text
            With DBCmd.Parameters
                'Add Parameter and its Value
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IsInnerConnection Then
                    ' With a caller's transaction the connection is used as it stands; without one
                    ' it is opened here and closed after the delete.
                    DBCmd.Transaction = DBTrans
                Else
                    'Open Connection
                    DBCon.Open()
                End If
                DBCmd.ExecuteNonQuery()
                'Close Connection
                If Not IsInnerConnection Then DBCon.Close()
                ResultValue = EnumDeleteItems_PriceChangesLog.Success
            Catch ex As Exception
                LogError(ex, " ::Items_PriceChangesLog.DeleteItem")
                If IsInnerConnection Then
                    ' Inside a caller's transaction the failure is rethrown so the caller's own
                    ' catch runs and can roll back. The new Exception carries no message and no
                    ' inner exception, so the detail exists only in the log written above.
                    Throw New Exception
                End If
                ResultValue = EnumDeleteItems_PriceChangesLog.Error_
            Finally
                If Not IsInnerConnection Then DBCon.Dispose()
            End Try
        End Using
        Return ResultValue
    End Function
#End Region

#Region "DeleteSomeItems by Key(Serial) List"
    ''' <summary>
    ''' Deletes every listed Serial as one unit. Without a caller's transaction it opens a
    ''' connection, begins a transaction and stores it in the ByRef DBTrans, so each DeleteItem runs
    ''' inside it and throws on failure; one failure rolls back every earlier delete and returns
    ''' False, and in this case DBTrans is Nothing again on return. An empty list commits an empty
    ''' transaction and returns True; a Nothing list throws in the loop and ends in rollback and
    ''' False.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim DeleteDone As Boolean = False
        'Connection of the database
        Dim DBCon As SqlConnection = Nothing
        'Specifiy that the connection will be created not pass'd
        Dim IsInnerConnection As Boolean = False
        'check that the connection is already created or not
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            IsInnerConnection = True
        End If
        Try
            If Not IsInnerConnection Then
                DBCon.Open()
                ' Assigning to the ByRef parameter is what makes DeleteItem below see a
                ' transaction: it then skips opening a connection and throws rather than returning
                ' Error_.
                DBTrans = DBCon.BeginTransaction
            End If
            For Each Serial As Int32 In Serials
                ' Any result other than Success throws into the catch, the single place where this
                ' method's own transaction is rolled back.
                If DeleteItem(Serial, DBTrans) = EnumDeleteItems_PriceChangesLog.Success Then
                Else
                    Throw New Exception
                End If
            Next
            If Not IsInnerConnection Then
                ' Commit happens only after every Serial was deleted; DBTrans is then cleared so
                ' the caller's variable does not keep a finished transaction.
                DBTrans.Commit()
                DBTrans = Nothing
                DBCon.Close()
            End If
            DeleteDone = True
        Catch ex As Exception
            LogError(ex, " ::Items_PriceChangesLog.DeleteSomeItems")
            DeleteDone = False
            ' With a caller's transaction nothing is rolled back here and rollback is left to the
            ' caller; the new Exception carries no message, so the detail is only in the log.
            If IsInnerConnection Then
                Throw New Exception
            End If
            ' DBTrans is still Nothing if Open or BeginTransaction failed, so the rollback only
            ' runs once a transaction exists.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            DBCon.Dispose()
        End Try
        Return DeleteDone
    End Function
#End Region

#Region "DeleteSomeItems by SearchCriteria List"
    ''' <summary>
    ''' Finds the matching Serials with GetDataTable, selecting only Serial with the caller's
    ''' filters and transaction, then hands them to the list overload. Returns False without
    ''' deleting when the query produced no table; zero matching rows give an empty list, which
    ''' deletes nothing and returns True. With a transaction, a query failure throws out of this
    ''' method instead.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim DeleteDone As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Int32)
        ' The blank arguments leave RowNumber, ResultsCount, SortColumns, RandomResults and
        ' GroupBy at their defaults, so this is a plain unpaged select of Serial.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet with no tables when its Fill failed without a
        ' transaction; that is treated as a failed delete.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next
        ' DBTrans is passed on ByRef, so when none was given the list overload starts and clears
        ' its own transaction through the caller's variable.
        If DeleteSomeItems(Serials, DBTrans) Then
            DeleteDone = True
        End If
        Return DeleteDone
    End Function
#End Region

#Region "GetDataTable"
        ''' <summary>
        ''' Builds one SQL text, runs it with SqlDataAdapter and returns the DataSet with its tables
        ''' renamed d0, d1 and so on. Without an enabled RowNumber the result is one table,
        ''' optionally limited by top and sorted. With RowNumber enabled the query becomes a CTE
        ''' named tbl that adds a RowNumber column, and two statements run: the page rows go to d0
        ''' and a single RowsCount row, the count of all rows the CTE produced, goes to d1.
        ''' </summary>
        Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
            Dim sb As New Text.StringBuilder
            Dim PList As New List(Of SqlParameter)
            Dim IsRowNumber As Boolean = False
            ' IsRowNumber is True only when a RangeInfo was passed and its Enable is set; a
            ' disabled RangeInfo gives the plain query.
            If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
                IsRowNumber = True
            End If
            ' Example: Cols {Serial, Itemcode}, no filters, no sort and RowNumber 11 to 20 give
            ' with tbl as (select Serial,Itemcode,Row_number() over ( order by serial) as
            ' 'RowNumber' From [Items_PriceChangesLog] where Serial<>0 )select * from tbl where
            ' RowNumber between 11 and 20 order by RowNumber; followed by the same CTE ending in
            ' select count(*) as RowsCount from tbl.
            With sb
                If IsRowNumber Then
                    .Append("with tbl as (select ")
                Else
                    .Append("select ")
                    ' In the plain query top N goes right after select; in the paged query it is
                    ' applied later to the outer select, so there it trims the page rather than
                    ' the numbered set.
                    If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
                End If
                ' Each column is followed by a comma: the plain query removes the last one below,
                ' while the paged query keeps it to separate the Row_number column. Cols needs at
                ' least one entry.
                For Each Col As EnumColumns In Cols
                    .Append(GetColumnName(Col)).Append(",")
                Next
                If IsRowNumber Then
                    .Append("Row_number() over ( order by ")
                    Dim IsSort As Boolean = True
                    If Not IsNothing(SortColumns) Then
                        If SortColumns.Count > 0 Then
                            ' GetSortQuery returns text starting with ' order by ', which is 10
                            ' characters; Substring drops that prefix so only the column list goes
                            ' inside OVER. For {Itemcode desc} that is [Itemcode] desc. In paged
                            ' mode RandomResults only reaches the query through here, as a
                            ' trailing ,newid(), and only when sort columns exist.
                            .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                        Else
                            IsSort = False
                        End If
                    Else
                        IsSort = False
                    End If
                    ' With no sort columns the row numbers follow serial, unless a group by leaves
                    ' serial out.
                    If Not IsSort Then
                        ' SQL Server allows only grouped columns in the OVER ordering of a grouped
                        ' query, which is why serial is used only when there is no grouping or the
                        ' grouping includes Serial. The loop scans the member names because
                        ' EnumColumns has a Serial member.
                        Dim ColNames = System.Enum.GetNames(GetType(EnumColumns))
                        For i As Integer = 0 To ColNames.Length - 1
                            If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                                .Append("serial")
                                IsSort = True
                                Exit For
                            End If
                        Next
                        If Not IsSort Then
                            ' Fallback when serial cannot be used: the first selected column,
                            ' which is why paged mode reads Cols(0).
                            .Append(GetColumnName(Cols(0)))
                        End If
                    End If
                    ' The alias RowNumber is what the outer select filters with between and orders
                    ' by.
                    .Append(") as 'RowNumber'")
                Else
                    .Remove(.Length - 1, 1)
                End If
                ' The fixed condition Serial<>0 gives every filter fragment something to follow,
                ' since Getfilters starts each one with and or or; it also keeps rows with Serial
                ' 0 out of every result.
                .Append(" From [Items_PriceChangesLog] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
                ' Getfilters returns the condition text and adds its values to PList as @f0, @f1
                ' and so on, in the order they appear in the text.
                .Append(Getfilters(Filters, PList))
                If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Col In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    ' Drops the trailing comma after the last group column.
                    .Remove(.Length - 1, 1)
                End If
                If Not IsRowNumber Then
                    ' Sorting is added only to the plain query; in the paged query the order comes
                    ' from Row_number and the outer order by RowNumber.
                    .Append(GetSortQuery(SortColumns, RandomResults))
                Else
                    .Append(")select ")

                    ' CTEStr holds the whole CTE up to and including ')select ', so the count
                    ' statement can repeat it; a CTE is visible only to the single statement that
                    ' follows it.
                    Dim CTEStr As String = .ToString
                    If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                    .Append(" * from tbl")
                    If RowNumber.Enable Then
                        ' between is inclusive at both ends: FromValue 11 and ToValue 20 give rows
                        ' numbered 11 to 20, ten rows. The bounds are converted with CInt and
                        ' written into the text rather than sent as parameters.
                        .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                    End If
                    .Append(" order by RowNumber")
                    ' The second statement repeats the CTE with count(*), so the filters run again
                    ' and one row holding RowsCount comes back as the second table.
                    .Append(";").Append(CTEStr).Append(" count(*) as RowsCount from tbl")
                    CTEStr = Nothing
                End If
            End With
            Dim oDS As New DataSet("D")
            Dim DBCon As SqlConnection = Nothing
            ' The connection is not opened here: SqlDataAdapter.Fill opens a closed connection and
            ' closes it again, and a transaction's connection is used as it stands.
            If IsNothing(DBTrans) Then
                DBCon = New SqlConnection(ConStr)
            Else
                DBCon = DBTrans.Connection
            End If
            Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                sb = Nothing
                ' Each parameter Getfilters created is moved onto this command, where its name
                ' matches an @f placeholder in the text.
                If PList.Count > 0 Then
                    For Each oParam In PList
                        DBCmd.Parameters.Add(oParam)
                    Next
                    PList.Clear()
                End If
                PList = Nothing
                If Not IsNothing(DBTrans) Then
                    DBCmd.Transaction = DBTrans
                End If
                Using oDA As New SqlDataAdapter(DBCmd)
                    Try
                        ' Each result set becomes its own table, Table and Table1 by default; the
                        ' loop renames them d0 and d1 in order, so the page is d0 and the
                        ' RowsCount row is d1.
                        oDA.Fill(oDS)
                        For i As Integer = 0 To oDS.Tables.Count - 1
                            oDS.Tables(i).TableName = "d" & i
                        Next
                    Catch ex As Exception
                        ' Without a transaction the error is logged and the DataSet is returned as
                        ' Fill left it, with no tables if the first statement failed;
                        ' DeleteSomeItems checks for that through Tables.Count. Inside a
                        ' transaction the error is rethrown with the full original text as its
                        ' message, so the caller can roll back.
                        LogError(ex, " ::Items_PriceChangesLog.GetDataTable")
                        If Not IsNothing(DBTrans) Then
                            Throw New Exception(ex.ToString)
                        End If
                    End Try
                End Using
            End Using
            Return oDS
        End Function

#End Region

#Region "UpdateDataTable"
    ''' <summary>
    ''' Sends a DataTable's pending changes in one transaction: Added rows are inserted, Modified
    ''' rows updated by PrimaryColumn, Deleted rows removed through DeleteItem by their original
    ''' Serial, and Unchanged or Detached rows skipped. Both statements are built once and reused
    ''' for every row. Each name in Columns must be a column of Tablex, as values are read from the
    ''' row by that name. RowState is not reset afterwards, so the rows keep their Added or Modified
    ''' state after a successful call.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim SQLInsertCmd As New StringBuilder("Insert Into Items_PriceChangesLog (")
        Dim SQLUpdateCmd As New StringBuilder("Update Items_PriceChangesLog set ")
        Dim ParamNames As New StringBuilder
        For Each Col In Columns
            SQLInsertCmd.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If ParamNames.Length <> 0 Then
                ParamNames.Append(",")
            End If
            ParamNames.Append("@").Append(GetColumnName(Col))
            SQLUpdateCmd.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        SQLInsertCmd.Remove(SQLInsertCmd.Length - 1, 1)
        ' Example: Columns {Itemcode, Scode} give Insert Into Items_PriceChangesLog
        ' ([Itemcode],[Scode]) values (@Itemcode,@Scode); set @newcode=@@identity.
        SQLInsertCmd.Append(") values (").Append(ParamNames.ToString).Append("); set @newcode=@@identity")
        ParamNames = Nothing
        SQLUpdateCmd.Remove(SQLUpdateCmd.Length - 1, 1)
        ' With PrimaryColumn Serial the same columns give Update Items_PriceChangesLog set
        ' Itemcode=@Itemcode,Scode=@Scode where Serial=@Serial; the key value is added as its own
        ' parameter for each Modified row.
        SQLUpdateCmd.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim DBCon As SqlConnection = Nothing
        Dim IsInnerConnection As Boolean = False
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
            IsInnerConnection = True
        End If
        Using DBCmd As New SqlCommand("", DBCon)
            Try
                If Not IsInnerConnection Then
                    DBCon.Open()
                    ' DBTrans is ByRef, so a caller that passed a variable holding Nothing holds
                    ' this transaction during the call. It is set back to Nothing once committed or
                    ' rolled back.
                    DBTrans = DBCon.BeginTransaction
                End If
                ' Set on both paths, since every statement in the loop, including the DeleteItem
                ' calls, runs in this one transaction.
                DBCmd.Transaction = DBTrans
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                DBCmd.CommandText = SQLInsertCmd.ToString
                            Else
                                DBCmd.CommandText = SQLUpdateCmd.ToString
                            End If
                            With DBCmd.Parameters
                                ' The one command is reused for every row, so the previous row's
                                ' parameters are cleared first.
                                .Clear()
                                For Each Col In Columns
                                    ' Each value is taken from the row as stored; a DBNull in the
                                    ' row is sent as NULL.
                                    .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", System.Data.SqlDbType.Int).Direction = Data.ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            DBCmd.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column
                                ' whatever PrimaryColumn is, and the row stays in the Added state.
                                Row(GetColumnName(EnumColumns.Serial)) = DBCmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A Deleted row's current values can no longer be read, so Serial
                            ' comes from the Original version. DeleteItem runs in the transaction
                            ' and throws on failure, which sends control to the catch and, for
                            ' this method's own transaction, rolls back the whole batch.
                            DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not IsInnerConnection Then
                    ' Commit happens only after every row succeeded; DBTrans is then cleared so
                    ' the caller's ByRef variable does not keep a finished transaction.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    DBCon.Close()
                End If
                result = True
            Catch ex As Exception
                LogError(ex, " ::Items_PriceChangesLog.UpdateDataTable")
                result = False
                ' In a caller's transaction nothing is rolled back here; the failure goes back as
                ' a new Exception with no message, and the detail is only in the log.
                If IsInnerConnection Then
                    Throw New Exception
                End If
                ' Reached only for this method's own transaction; DBTrans is still Nothing if
                ' opening the connection failed, so no rollback runs then.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                DBCon.Dispose()
            End Try
        End Using
        Return result
    End Function
#End Region

#Region "LoadDataObj"
    ''' <summary>
    ''' Maps the first table of GetDataTable's result to Info objects, copying only the columns
    ''' named in Cols; every other field keeps its default. RandomResults stays False and no
    ''' transaction is used. In paged mode the first table is the page and the RowsCount table is
    ''' not read. Any failure is logged and returns Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Items_PriceChangesLogInfo)
        Dim ResultList As New List(Of Items_PriceChangesLogInfo)
        Try
            ' When GetDataTable's first statement fails it returns a DataSet with no tables, so
            ' Tables(0) throws here and ends in the catch below.
            For Each RowObj As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DataObj As New Items_PriceChangesLogInfo
                For Each Col As EnumColumns In Cols
                    ' NoColumnName matches no case and is skipped; each other column is read by
                    ' the name GetColumnName gives, so every entry in Cols must also be a column
                    ' of the result.
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Serial = CInt(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Itemcode = CInt(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.FieldType
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.FieldType = CInt(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Servernowx
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Servernowx = CInt(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Originalfieldvalue
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Originalfieldvalue = CDec(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Newfieldvalue
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Newfieldvalue = CDec(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Scode = CInt(RowObj(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(RowObj(GetColumnName(Col))) Then
                                DataObj.Servernow = CDate(RowObj(GetColumnName(Col)))
                            End If
                    End Select
                Next
                ResultList.Add(DataObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Items_PriceChangesLog.GetListDataObj")
            ' Nothing signals failure; an empty list means the query ran and matched no rows.
            ResultList = Nothing
        End Try
        Return ResultList
    End Function
#End Region

#Region "GetObject to add or update"
    ''' <summary>
    ''' Builds an Info object from the arguments without any database access; neither the cache nor
    ''' the table changes, and no value is checked.
    ''' </summary>
    Public Function GetObject( _
        ByVal Serial As Int32, _
        ByVal Itemcode As Int32, _
        ByVal FieldType As Int32, _
        ByVal Servernowx As Int32, _
        ByVal Originalfieldvalue As Decimal, _
        ByVal Newfieldvalue As Decimal, _
        ByVal Scode As Int32, _
        ByVal Servernow As DateTime _
    ) As Items_PriceChangesLogInfo
        Dim DataObj As New Items_PriceChangesLogInfo
        With DataObj
            .Serial = Serial
            .Itemcode = Itemcode
            .FieldType = FieldType
            .Servernowx = Servernowx
            .Originalfieldvalue = Originalfieldvalue
            .Newfieldvalue = Newfieldvalue
            .Scode = Scode
            .Servernow = Servernow
        End With
        Return DataObj
    End Function
#End Region

#Region "Get Properties From Table"
    ''' <summary>
    ''' This is the default property, so dao(serial) reads or writes Itemcode. The getter returns
    ''' the cached object's value when the cached object holds this Serial. Otherwise LoadItem
    ''' loads Serial and also caches that row. If that load
    ''' fails, LoadItem returns Nothing and the read throws.
    ''' </summary>
    Default Public Overloads Property Itemcode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Itemcode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
        End Get
        Set(ByVal value As Int32)
            ' UpdateDB False skips the UPDATE entirely and leaves only the cache step below.
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Itemcode)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                ' Example: Serial 42 gives Update Items_PriceChangesLog set [Itemcode]=@Itemcode
                ' where Serial=42. The Int32 Serial is written into the text as digits and the new
                ' value travels as a parameter. An update that matches no row raises no error.
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            ' As in SaveData, a command on a connection holding an open
                            ' transaction has to carry that transaction.
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown before logging,
                        ' carried by a new Exception, so the caller aborts and the cache below is
                        ' left untouched. With its own connection the error is logged and rethrown,
                        ' so the cache is left untouched too.
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Itemcode")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cached object with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next read loads the row.
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Itemcode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the FieldType column: the getter serves the cache or loads the row,
    ''' and the setter runs a one-column UPDATE, then patches the cache only when it holds this
    ''' Serial.
    ''' </summary>
    Public Overloads Property FieldType(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.FieldType
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).FieldType
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.FieldType)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.FieldType")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.FieldType = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the Servernowx column. SaveData never writes this column, so in this
    ''' class only this setter and UpdateDataTable change it.
    ''' </summary>
    Public Overloads Property Servernowx(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Servernowx
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernowx
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Servernowx)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Servernowx")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Servernowx = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the Originalfieldvalue column, with the Decimal value sent as a
    ''' parameter.
    ''' </summary>
    Public Overloads Property Originalfieldvalue(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Originalfieldvalue
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Originalfieldvalue
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Originalfieldvalue)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Originalfieldvalue")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Originalfieldvalue = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the Newfieldvalue column. Changing it does not touch
    ''' Originalfieldvalue; each column is written by its own UPDATE.
    ''' </summary>
    Public Overloads Property Newfieldvalue(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Newfieldvalue
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Newfieldvalue
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Newfieldvalue)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Newfieldvalue")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Newfieldvalue = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the Scode column, with the same cache and transaction rules.
    ''' </summary>
    Public Overloads Property Scode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Scode")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Scode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode on the Servernow column, which SaveData never writes. AddWithValue sends
    ''' a DateTime as SQL datetime, whose range starts in 1753, so writing a default DateTime (year
    ''' 1) fails and the setter rethrows.
    ''' </summary>
    Public Overloads Property Servernow(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As DateTime)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                Dim sb As New StringBuilder("Update Items_PriceChangesLog set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlConnection = Nothing
                Dim IsInnerConnection As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlConnection(ConStr)
                Else
                    DBCon = DBTrans.Connection
                    IsInnerConnection = True
                End If
                Using DBCmd As New SqlCommand(sb.ToString, DBCon)
                    sb = Nothing
                    DBCmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInnerConnection Then
                            DBCmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        DBCmd.ExecuteNonQuery()
                        If Not IsInnerConnection Then DBCon.Close()
                    Catch ex As Exception
                        If IsInnerConnection Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Items_PriceChangesLog.Servernow")
                        Throw
                    Finally
                        If Not IsInnerConnection Then DBCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Servernow = value
                End If
            End If
        End Set
    End Property
#End Region

#Region "Columns enum"
    ''' <summary>
    ''' GetDataTable scans these member names for Serial. NoColumnName names no column:
    ''' GetColumnName gives an empty string for it, and Getfilters then writes no column name.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Itemcode
        FieldType
        Servernowx
        Originalfieldvalue
        Newfieldvalue
        Scode
        Servernow
        NoColumnName
    End Enum

    ''' <summary>
    ''' Each member maps to its own name, so the result matches Col.ToString. The Case Else only
    ''' applies to a value outside the enum, whose ToString is its number; for example CType(99,
    ''' EnumColumns) gives 99.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.FieldType
                Return "FieldType"
            Case EnumColumns.Servernowx
                Return "Servernowx"
            Case EnumColumns.Originalfieldvalue
                Return "Originalfieldvalue"
            Case EnumColumns.Newfieldvalue
                Return "Newfieldvalue"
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
#End Region

#Region "Sort Columns OBJ"
    ''' <summary>
    ''' One sort key for GetSortQuery; IsDesc adds desc, otherwise the default ascending order
    ''' applies.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region

    ''' <summary>
    ''' Builds the ORDER BY text: {Itemcode desc, Serial} with RandomResults gives ' order by
    ''' [Itemcode] desc,[Serial],newid()'. With no sort columns RandomResults alone gives ' order by
    ''' newid() ', and with neither the result is empty. GetDataTable depends on the ' order by '
    ''' prefix when it strips it for the OVER clause.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function

#Region "Criteria OBJ"
    ''' <summary>
    ''' One condition for Getfilters. ConditionType picks the connector written before it, Position
    ''' adds an opening or closing bracket, DataType decides whether KeyValue becomes a parameter or
    ''' literal text, and ContainsType matters only for the Contains operation on Txt values.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = EnumColumns.Serial
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The defaults join with and, add no brackets and join search words with And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class
#End Region

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As New StringBuilder
        If Not IsNothing(Filters) Then
            Dim IsValidFilter As Boolean
            With sb
                IsValidFilter = True
                For Each Filter As Criteria In Filters
                    IsValidFilter = True
                    ' A RangeValues filter whose RangeInfo is not enabled is skipped whole,
                    ' connector and brackets included, so any bracket it carried is not written
                    ' either.
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        IsValidFilter = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If IsValidFilter Then
                        'Condition type
                        Select Case Filter.ConditionType
                            ' Empty_ writes no connector, so the fragment follows the previous
                            ' text directly.
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        'Open brackets or not
                        Select Case Filter.Position
                            ' Brackets are written only as asked; keeping OpenBracket and
                            ' CloseBracket filters balanced is up to the caller, and a close comes
                            ' after that filter's value.
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        'It is a contains operation
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' The Contains form is written as the operation text followed by
                                ' (column, value); the value is a parameter holding the
                                ' GetSearchQuery output, and the closing ')' follows it.
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        'append the col name
                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName
                                'Do nothing
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                'Do nothing
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' Txt parameters are named by AddFilterParameter and numbered
                                        ' by their place in PList, for example @f0, and
                                        ' KeyValue must not be Nothing here since
                                        ' ToString is called on it.
                                        .Append(AddFilterParameter(PList, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, Filter.KeyValue.ToString))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The text GetSerialsStrFromList returns is appended as it stands,
                                ' with no parameter.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Int32))))
                            Case EnumDataType.Int
                                ' KeyValue is converted to Int32 and written as digits; a value
                                ' that cannot convert throws out of Getfilters.
                                .Append(CType(Filter.KeyValue, Int32))
                            Case EnumDataType.RangeValues
                                If IsValidFilter Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' Two parameters joined by ' And ', From before To; as the
                                        ' first parameters of a query they read @f0 And @f1.
                                        sb.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                                'Do nothing
                            Case Else
                                ' Every other data type sends KeyValue as one parameter, where
                                ' Nothing becomes NULL.
                                .Append(AddFilterParameter(PList, Filter.KeyValue))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        'Close brackets or not
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return sb.ToString
    End Function

    Private Function AddFilterParameter(ByVal PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim ParamName As String = "@f" & PList.Count.ToString
        PList.Add(New SqlParameter(ParamName, If(Value, CObj(DBNull.Value))))
        Return ParamName
    End Function

#Region "IN Filter string"
    ''' <summary>
    ''' Words split on spaces are joined by " And " or " Or " according to ContainsType.
    ''' Words inside a double-quoted phrase are joined by " near " instead. With And_, the input red
    ''' "big box" car gives red And "big near box" And car. A quote standing alone as a word gets no
    ''' " near " beside it, so a phrase with spaced quotes around big and box gives "big near box".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New StringBuilder
        ' Splitting only on spaces, with empty entries removed, collapses runs of spaces; an empty
        ' or all-space string gives an empty result. Tabs stay inside the words.
        Dim Strings As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Integer = 0
        Dim IsSentence As Boolean = False
        With sb
            While I < Strings.Length
                If I <> 0 Then
                    If IsSentence Then
                        If Strings(I - 1) <> """" And Strings(I) <> """" Then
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
                ' A word with an odd number of quotes toggles phrase mode, so quotes are expected on
                ' the outer words of a phrase.
                If (Strings(I).Length - Strings(I).Replace("""", "").Length) Mod 2 = 1 Then
                    ' The toggle comes after this word's separator was chosen, so the word that
                    ' opens a phrase is preceded by And or Or and the word that closes it by near.
                    ' A phrase left open runs to the end of the input with near between its words.
                    If IsSentence Then
                        IsSentence = False
                    Else
                        IsSentence = True
                    End If
                End If
                sb.Append(Strings(I))
                I += 1
            End While
        End With
        Return sb.ToString
    End Function
#End Region

#Region "Taken"
    ''' <summary>
    ''' Removes the listed common words, single digits and single letters as whole words,
    ''' ignoring case. It then collapses whitespace and trims. "The red box of 3 items" gives "red
    ''' box items".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Each \s? takes at most one space with the match on either side, and the match is
        ' replaced by one space, so removed words never glue their neighbours together. Word
        ' boundaries treat punctuation as a break, so a listed word next to punctuation is removed
        ' as well.
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim temp As String = System.Text.RegularExpressions.Regex.Replace(s, pattern, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses any whitespace run, tabs and newlines included, into one space before
        ' trimming.
        temp = System.Text.RegularExpressions.Regex.Replace(temp, "\s+", " ")
        Return temp.Trim
    End Function
#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls
    ''' <summary>
    ''' Only the cache is released; this class keeps no connection in a field, so there is nothing
    ''' else to free. The disposing flag is not consulted, and after Dispose the methods still work,
    ''' with the next property read reloading its row.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in the above Dispose(ByVal disposing As Boolean) Sub.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
