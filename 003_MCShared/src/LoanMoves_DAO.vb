' Reads, writes and deletes rows of the LoanMoves table through SqlClient, building the SQL text
' from the column names GetColumnName returns. LoadItem and the per-column properties share one
' cached LoanMoveInfo in DataObj: getters reuse it only when its Serial matches, and setters write
' the database before the cache. GetDataTable is the general query builder, combining selected
' columns, the WHERE tail from Getfilters, grouping, GetSortQuery ordering and optional row-number
' paging; GetListDataObj, the criteria overload of DeleteSomeItems and
' CanDeleteLoanAccount_WithExceptionHandling all read through it. Write methods take an optional
' SqlTransaction: with one they run on its connection and leave commit, rollback and disposal to
' the caller, without one they open their own connection, and the multi-row ones also begin and
' commit their own transaction.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' Each instance holds at most one cached row in DataObj, so alternating gets between two Serials
''' on one instance reload the row from the database on every switch.
''' </summary>
Public Class LoanMoves_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Cached row read by the column property getters. LoadItem fills it, the property setters
    ''' change it, and Dispose clears it.
    ''' </summary>
    Private DataObj As LoanMoveInfo = Nothing
    ''' <summary>
    ''' Set by Dispose(Boolean); nothing else in the class reads it, so properties used after
    ''' Dispose still work and LoadItem fills DataObj again.
    ''' </summary>
    Private disposedValue As Boolean = False

#Region "Data Object Class"
    ''' <summary>
    ''' Holds one LoanMoves row, one public field per EnumColumns member except NoColumnName; a NULL
    ''' column read by LoadItem or GetListDataObj leaves the matching field at its initial value.
    ''' </summary>
    Public Class LoanMoveInfo
        ''' <summary>
        ''' 0 means no row: SaveData treats it as a request to insert, and LoadItem leaves it at 0
        ''' when the key is not found.
        ''' </summary>
        Public Serial As Integer
        Public Movedate As Integer
        Public Movetext As String = ""
        Public Safemove As Integer
        Public Loan As Decimal
        Public Payment As Decimal
        Public Loancode As Integer
        Public Movecode As Integer
        Public Adjustment As Integer
    End Class
#End Region

#Region "Connection String and Database Name"
    ''' <summary>
    ''' Only hands the connection string and database name to SoftexDAO; no connection is opened
    ''' here, and each method creates its own from ConStr when no transaction is given.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#End Region


#Region "Loading Methods"

    ''' <summary>
    ''' Loads a data object from the database using the Primary Key
    ''' </summary>
    ''' <param name="Serial">Primary Key</param>
    ''' <returns>Returns Data object, otherwise it returns nothing</returns>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As LoanMoveInfo
        ' Starts as an empty object, so a Serial with no row returns a LoanMoveInfo whose Serial
        ' is 0 rather than Nothing; only an exception produces Nothing.
        Dim ReturnedObj As New LoanMoveInfo
        ' A new connection per call, closed by the Using block on every path, including the error
        ' path that skips the explicit Close.
        Using Con As New System.Data.SqlClient.SqlConnection(ConStr)
            ' select * brings back every column, and each is then read from the reader by the name
            ' GetColumnName gives it; the key is passed as the @Serial parameter.
            Using _Comm As New System.Data.SqlClient.SqlCommand("select * from [LoanMoves] where [" & Me.GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                _Comm.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim Result As SqlClient.SqlDataReader = _Comm.ExecuteReader
                    ' Only the first row is read; with no row every field, Serial included, keeps
                    ' its default.
                    If Result.Read Then
                        ' Serial is copied from the argument rather than the reader, and only when
                        ' a row was found, which is what lets callers tell a miss (Serial 0) from
                        ' a hit.
                        ReturnedObj.Serial = Serial
                        ' Each column is tested for DBNull before its CType, because CType of
                        ' DBNull.Value to Integer or Decimal throws; a NULL leaves the field's
                        ' default in place.
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Movedate))) Then
                            ReturnedObj.Movedate = CType(Result(Me.GetColumnName(EnumColumns.Movedate)), Integer)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Movetext))) Then
                            ReturnedObj.Movetext = CType(Result(Me.GetColumnName(EnumColumns.Movetext)), String)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Safemove))) Then
                            ReturnedObj.Safemove = CType(Result(Me.GetColumnName(EnumColumns.Safemove)), Integer)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Loan))) Then
                            ReturnedObj.Loan = CType(Result(Me.GetColumnName(EnumColumns.Loan)), Decimal)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Payment))) Then
                            ReturnedObj.Payment = CType(Result(Me.GetColumnName(EnumColumns.Payment)), Decimal)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Loancode))) Then
                            ReturnedObj.Loancode = CType(Result(Me.GetColumnName(EnumColumns.Loancode)), Integer)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Movecode))) Then
                            ReturnedObj.Movecode = CType(Result(Me.GetColumnName(EnumColumns.Movecode)), Integer)
                        End If
                        If Not IsDBNull(Result(Me.GetColumnName(EnumColumns.Adjustment))) Then
                            ReturnedObj.Adjustment = CType(Result(Me.GetColumnName(EnumColumns.Adjustment)), Integer)
                        End If
                    End If
                    Result.Close()
                    Result = Nothing
                    Con.Close()
                Catch ex As Exception
                    ' Any failure is logged and Nothing is returned, so callers must handle both
                    ' Nothing (error) and the Serial-0 object (no row).
                    LogError(ex, " :: LoanMoves.LoadItem")
                    ReturnedObj = Nothing
                End Try
            End Using
        End Using
        ' With the default True, the result replaces the cache even when it is the Serial-0 object
        ' or Nothing, so a missed or failed load also drops whatever row was cached before.
        If UpdateInternalObj Then DataObj = ReturnedObj
        Return ReturnedObj

    End Function

#End Region

#Region "Add/Update"

    ''' <summary>
    ''' Saves a row in the LoanMoves Table. If Serial=0 then a new row is inserted
    ''' </summary>
    ''' <returns>Returns an object of the type SaveResult which contains the result, the new serial number and the error message if any</returns>
    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Movetext As String, ByVal Safemove As Integer, ByVal Loan As Decimal, ByVal Payment As Decimal, ByVal Loancode As Integer, ByVal Movecode As Integer, ByVal Adjustment As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim ReturnedResult As New SaveResult
        Dim Con As SqlClient.SqlConnection = Nothing
        ' True when the caller owns the connection; in that case this method never opens, closes
        ' or disposes it.
        Dim CurrentTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            ' The command runs on the transaction's own connection, which SqlClient requires to be
            ' open, since no Open is called on this path.
            Con = DBTrans.Connection
            CurrentTrans = True
        End If
        Dim _strSQL As New StringBuilder
        ' Serial 0 selects an insert; any other value updates that row. The affected-row count is
        ' not read, so an update that matches no row still ends in Success with the Serial passed
        ' in.
        If Serial = 0 Then
            ' The insert lists the eight non-key columns in enum order and reads the new identity
            ' into the @newcode output parameter in the same batch.
            _strSQL.Append("Insert Into LoanMoves ([").Append(Me.GetColumnName(EnumColumns.Movedate)).Append("],[").Append(Me.GetColumnName(EnumColumns.Movetext)).Append("],[").Append(Me.GetColumnName(EnumColumns.Safemove)).Append("],[").Append(Me.GetColumnName(EnumColumns.Loan)).Append("],[").Append(Me.GetColumnName(EnumColumns.Payment)).Append("],[").Append(Me.GetColumnName(EnumColumns.Loancode)).Append("],[").Append(Me.GetColumnName(EnumColumns.Movecode)).Append("],[").Append(Me.GetColumnName(EnumColumns.Adjustment)).Append("]) Values (@Movedate,@Movetext,@Safemove,@Loan,@Payment,@Loancode,@Movecode,@Adjustment) set @newcode=@@identity")
        Else
            ' All eight non-key columns are written every time, so every argument must hold the
            ' value wanted, not only the changed ones.
            _strSQL.Append("UPDATE LoanMoves SET [").Append(Me.GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(Me.GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(Me.GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(Me.GetColumnName(EnumColumns.Loan)).Append("]= @Loan,[").Append(Me.GetColumnName(EnumColumns.Payment)).Append("]= @Payment,[").Append(Me.GetColumnName(EnumColumns.Loancode)).Append("]= @Loancode,[").Append(Me.GetColumnName(EnumColumns.Movecode)).Append("]= @Movecode,[").Append(Me.GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment where Serial=@Serial")
        End If

        Using _Comm As New SqlClient.SqlCommand(_strSQL.ToString, Con)
            _strSQL = Nothing
            _Comm.CommandType = CommandType.Text
            With _Comm.Parameters
                ' GetColumnName returns the same text as the placeholders in the SQL above, so
                ' Movedate gives @Movedate; @Serial is also added for an insert, where the SQL
                ' does not use it, and @newcode for an update, where it stays unset.
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Movedate), Movedate)
                ' SqlClient treats a parameter whose Value is Nothing as not supplied, so a
                ' Movetext of Nothing makes the statement fail and ends in Error_.
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Loan), Loan)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Payment), Payment)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Loancode), Loancode)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Movecode), Movecode)
                .AddWithValue("@" & Me.GetColumnName(EnumColumns.Adjustment), Adjustment)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection that has a pending local transaction must be enlisted in
            ' it, otherwise SqlClient refuses to execute it.
            If CurrentTrans Then _Comm.Transaction = DBTrans

            Try
                If Not CurrentTrans Then Con.Open()
                _Comm.ExecuteNonQuery()
                ' For an insert the Serial handed back becomes the identity read from @newcode;
                ' for an update it stays the Serial passed in.
                If Serial = 0 Then Serial = CInt(_Comm.Parameters("@newcode").Value)
                If Not CurrentTrans Then Con.Close()
                ' Both catch paths below pass 0 in place of the Serial.
                ReturnedResult.Finish(Serial, Result.Success, "")
            Catch Sqlex As SqlException
                LogError(Sqlex, " ::LoanMoves.SaveData")
                ' Error number 2601 maps to Result.SavedBefore; every other SqlException and any
                ' other exception map to Result.Error_. No exception leaves this method, even
                ' inside a caller's transaction, so such a caller learns of a failure only from
                ' the result.
                If Sqlex.Number = 2601 Then
                    ReturnedResult.Finish(0, Result.SavedBefore, "")
                Else
                    ReturnedResult.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::LoanMoves.SaveData")
                ReturnedResult.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; a caller's connection stays
                ' open for the rest of its transaction.
                If Not CurrentTrans Then Con.Dispose()
            End Try
        End Using
        Return ReturnedResult
    End Function

#End Region

#Region "Delete Methods"

    ''' <summary>
    ''' Outcome of DeleteItem; outside a caller's transaction a failure is reported as Error_ rather
    ''' than thrown.
    ''' </summary>
    Public Enum EnumDeleteLoanMove
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Deletes a row from the LoanMoves table 
    ''' </summary>
    ''' <param name="Serial">Primary Key</param>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteLoanMove
        ' New on an enum gives its zero value, Error_, which the success path then overwrites.
        Dim DeleteResult As New EnumDeleteLoanMove
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim CurrentTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CurrentTrans = True
        End If
        ' The count from ExecuteNonQuery is not read, so deleting a Serial that has no row still
        ' returns Success.
        Using _Comm As New SqlClient.SqlCommand("DELETE FROM LoanMoves WHERE Serial=@Serial", Con)
            _Comm.CommandType = CommandType.Text
            With _Comm.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' Inside a caller's transaction the command is only enlisted; otherwise this
                ' method opens the connection it created.
                If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                _Comm.ExecuteNonQuery()
                If Not CurrentTrans Then Con.Close()
                DeleteResult = EnumDeleteLoanMove.Success
            Catch ex As Exception
                LogError(ex, " ::LoanMoves.DeleteItem")
                ' With a caller's transaction a new exception without the original message reaches
                ' the caller, whose catch decides on rollback, as DeleteSomeItems and
                ' UpdateDataTable do; the original is only logged. Without one the error is
                ' returned as Error_.
                If CurrentTrans Then Throw New Exception Else DeleteResult = EnumDeleteLoanMove.Error_
            Finally
                ' Disposes only a connection created above.
                If Not CurrentTrans Then Con.Dispose()
            End Try
        End Using
        Return DeleteResult
    End Function
    ''' <summary>
    ''' Deletes some rows from the LoanMoves table, based on the serial numbers passed in
    ''' </summary>
    ''' <param name="Serials">List of Primary Keys of the rows to be deleted</param>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim CurrentTrans As Boolean = False
        ' DBTrans is ByRef: when none is passed, the transaction begun below is written into it,
        ' handed to DeleteItem for every Serial, and reset to Nothing in Finally.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CurrentTrans = True
        End If

        Try
            If Not CurrentTrans Then
                Con.Open()
                ' All deletes share this one transaction, so either every Serial is removed or,
                ' after the first failure, the rollback below removes none.
                DBTrans = Con.BeginTransaction
            End If
            ' An empty list commits an empty transaction and returns True; a Nothing list throws
            ' here and ends in False, or in a throw inside a caller's transaction.
            For Each Serial As Integer In Serials
                ' Because the transaction is passed in, a failing DeleteItem throws and lands in
                ' the catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteLoanMove.Success Then Throw New Exception
            Next
            If Not CurrentTrans Then
                DBTrans.Commit()
                Con.Close()
            End If
            Result = True
        Catch ex As Exception
            LogError(ex, " ::LoanMoves.DeleteSomeItems")
            Result = False
            ' Inside a caller's transaction the failure is passed up as a new exception and the
            ' rollback is left to the caller; otherwise this method rolls back its own transaction
            ' when one exists, since Con.Open can fail before BeginTransaction and leave DBTrans
            ' Nothing.
            If CurrentTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
        Finally
            ' Only state this method created is cleared, so a caller's transaction and connection
            ' come back untouched.
            If Not CurrentTrans Then
                DBTrans = Nothing
                Con.Dispose()
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Deletes some rows in the LoanMoves table, based on the criteria passed in
    ''' </summary>
    ''' <param name="Filters">Criteria used to select the rows to be deleted</param>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        ' Only the key is selected; the matching rows are then deleted by Serial through the list
        ' overload, inside one transaction.
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Filters of Nothing add no conditions, so every row with Serial <> 0 is selected and then
        ' deleted. With DBTrans the select runs in that transaction and sees its uncommitted
        ' changes.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet without tables when its query fails outside a
        ' transaction, so no table is read as failure.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            ' No matching rows gives an empty list, which the list overload treats as success and
            ' returns True.
            Serials.Add(CInt(Row(Me.GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then Result = True
        Return Result
    End Function

#End Region

#Region "GetDataTable Function"

    ''' <summary>
    ''' Fills a DataTable with data and returns it
    ''' </summary>
    ''' <param name="Cols">List of columns to select</param>
    ''' <param name="Filters">Criteria used to select the rows </param>
    ''' <param name="RowNumber">Range information if a sub-select is to be performed on the selected data (from a row number x to a row number y)</param>
    ''' <param name="ResultsCount">Top rows of the selection to be returned</param>
    ''' <param name="SortColumns">List of sort columns</param>
    ''' <param name="RandomResults">If True, results will be returned in a random order</param>
    ''' <returns>Returns a subset of data as a datatable</returns>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim _strSQL As New StringBuilder
        Dim _Plist As New List(Of SqlClient.SqlParameter)
        ' Paging is on only when RowNumber is given and its Enable is True; otherwise ResultsCount
        ' becomes a plain TOP on the single select.
        Dim IsRowNumberUsed As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then IsRowNumberUsed = True
        End If
        With _strSQL
            If IsRowNumberUsed Then
                ' With paging the column list goes into a CTE named tbl, so the generated
                ' RowNumber can be filtered in the outer select.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' ResultsCount of 0 or less adds no TOP.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            ' Every column is followed by a comma: with paging that comma separates the last
            ' column from Row_number(), without paging it is removed after this loop.
            For Each _Col As EnumColumns In Cols
                .Append(Me.GetColumnName(_Col)).Append(",")
            Next

            If IsRowNumberUsed Then
                .Append("Row_number() over ( order by ")
                Dim IsSortSpecified As Boolean = True
                If Not IsNothing(SortColumns) Then
                    ' GetSortQuery returns text starting with " order by ", which is cut off
                    ' because Row_number already wrote its own "order by"; with RandomResults its
                    ' ",newid()" tail stays, e.g. Loan descending with RandomResults gives "[Loan]
                    ' desc,newid()".
                    If SortColumns.Count > 0 Then .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length)) Else IsSortSpecified = False
                Else
                    IsSortSpecified = False
                End If
                If Not IsSortSpecified Then
                    'if not sort columns are specified, then the row number will be sorted according to the first  column in the array, if serial exists in the array then soritng is done to serial column
                    Dim cols_a() As String = System.Enum.GetNames(GetType(EnumColumns))
                    Dim _i As Integer
                    For _i = 0 To cols_a.Length - 1
                        If cols_a(_i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial") : IsSortSpecified = True : Exit For
                        End If
                    Next
                    If Not IsSortSpecified Then .Append(Me.GetColumnName(Cols(0)))
                End If


                ' Numbers start at 1 in the chosen order and appear as the RowNumber column of
                ' tbl.
                .Append(") as 'RowNumber'")
            Else
                ' Removes the comma after the last column.
                .Remove(.Length - 1, 1)
            End If

            ' "Serial<>0" is always the first condition, so each criterion Getfilters writes
            ' starts with its own " and " or " or "; an Empty_ first criterion would follow it
            ' with no joiner. AND binds tighter than OR, so an unbracketed OR_ criterion forms an
            ' alternative that this test does not cover.
            .Append(" From [LoanMoves] where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Values travel as parameters collected in _Plist, except Int and ListOfInteger
            ' values, which Getfilters writes into the SQL text.
            .Append(Getfilters(Filters, _Plist))

            'Add Group by
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                ' Only the GroupBy columns are grouped, so SQL Server accepts the query only when
                ' every selected column, and with paging the Row_number order column, is among
                ' them.
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not IsRowNumberUsed Then
                'add a sort statement
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                'wrap the statement in a CTE and add row_number sub select
                .Append(")select ")
                ' Tmp keeps everything up to ")select ", so the count statement appended later
                ' reuses the same CTE and filters. Full example: "with tbl as (select
                ' Serial,Loan,Row_number() over ( order by serial) as 'RowNumber' From [LoanMoves]
                ' where Serial<>0 ...)select * from tbl where RowNumber between 11 and 20 order by
                ' RowNumber;with tbl as (...)select count(*) as RowsCount from tbl".
                Dim Tmp As String = _strSQL.ToString
                ' TOP applies after the RowNumber range, so it can only shorten the page.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' FromValue and ToValue go in as integer literals; BETWEEN includes both ends,
                    ' so 11 and 20 give up to ten rows.
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If
                .Append(" order by RowNumber")
                ' The count covers all of tbl, ignoring the page range and TOP, and comes back as
                ' a second result set, so a paged call yields table d0 with the page and d1 with
                ' RowsCount.
                .Append(";").Append(Tmp).Append(" count(*) as RowsCount from tbl")
                Tmp = Nothing
            End If
        End With
        'Final preparation of SQL statement and parameters
        Dim _Ds As New DataSet("D")
        Dim Con As SqlClient.SqlConnection = Nothing
        ' No Open is called on the own-connection path: SqlDataAdapter.Fill opens a closed
        ' connection itself and closes it again afterwards.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        Using _Comm As New SqlClient.SqlCommand(_strSQL.ToString, Con)
            _strSQL = Nothing
            If _Plist.Count > 0 Then
                For Each _Param As SqlClient.SqlParameter In _Plist
                    _Comm.Parameters.Add(_Param)
                Next
                _Plist.Clear()
            End If
            _Plist = Nothing
            ' Enlisting is required here as in the write methods, since the transaction's
            ' connection has a pending transaction.
            If Not IsNothing(DBTrans) Then _Comm.Transaction = DBTrans
            Using _Da As New System.Data.SqlClient.SqlDataAdapter(_Comm)
                Try
                    ' Fill adds one table per result set, named Table, Table1 and so on by
                    ' default; the loop renames them d0, d1.
                    _Da.Fill(_Ds)
                    For i As Integer = 0 To _Ds.Tables.Count - 1
                        _Ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::LoanMoves.GetDataTable")
                    ' Outside a transaction a failure is only logged and the DataSet comes back
                    ' with whatever tables Fill produced, usually none, so callers test
                    ' Tables.Count; inside one the full exception text is rethrown, reaching the
                    ' caller's rollback.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return _Ds
    End Function
#End Region

#Region "Grid Interaction"
    ''' <summary>
    ''' Updates a datatable performing Insert, Update and delete operations at the same time
    ''' </summary>
    ''' <param name="Tablex">Datatable that contains the rows to be updated</param>
    ''' <param name="Columns">List of columns that comprise the new or updated rows</param>
    ''' <param name="PrimaryColumn">Primary Key Column of the datatable columns (Usually the serial column)</param>
    ''' <returns>True if the update is successful, otherwise it returns false</returns>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Stays False unless set; success returns True from inside the Try, so this variable is
        ' returned only after a failure outside a caller's transaction.
        Dim _ReturnedResult As Boolean
        Dim _InsertStr As New System.Text.StringBuilder("Insert Into LoanMoves (")
        Dim _UpdateStr As New System.Text.StringBuilder("Update LoanMoves set ")
        Dim _ValuesStr As New System.Text.StringBuilder

        ' One pass builds both statements from the same list; Columns {Movedate, Loan} with
        ' PrimaryColumn Serial give "Insert Into LoanMoves ([Movedate],[Loan]) values
        ' (@Movedate,@Loan); set @newcode=@@identity" and "Update LoanMoves set
        ' Movedate=@Movedate,Loan=@Loan where Serial=@Serial".
        For Each Col As EnumColumns In Columns
            _InsertStr.Append("[").Append(Me.GetColumnName(Col)).Append("]").Append(",")
            If _ValuesStr.Length <> 0 Then _ValuesStr.Append(",")
            _ValuesStr.Append("@").Append(Me.GetColumnName(Col))
            _UpdateStr.Append(Me.GetColumnName(Col)).Append("=@").Append(Me.GetColumnName(Col)).Append(",")
        Next
        ' Removes the comma after the last bracketed column name.
        _InsertStr.Remove(_InsertStr.Length - 1, 1)
        _InsertStr.Append(") values (").Append(_ValuesStr.ToString).Append("); set @newcode=@@identity")
        _ValuesStr = Nothing
        _UpdateStr.Remove(_UpdateStr.Length - 1, 1)
        ' The update matches on PrimaryColumn, while the Deleted case and the identity write-back
        ' below always use the Serial column.
        _UpdateStr.Append(" where ").Append(Me.GetColumnName(PrimaryColumn)).Append("=@").Append(Me.GetColumnName(PrimaryColumn))

        Dim Con As SqlClient.SqlConnection = Nothing
        Dim CurrentTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            CurrentTrans = True
        End If
        Using _Command As New SqlClient.SqlCommand("", Con)
            Try
                If Not CurrentTrans Then
                    Con.Open()
                    ' Added, modified and deleted rows all share this one transaction, so the
                    ' table is saved as a whole or, after a failure, rolled back as a whole.
                    DBTrans = Con.BeginTransaction
                End If
                _Command.Transaction = DBTrans
                ' Rows that are Unchanged or Detached are skipped. Row states are left as they
                ' are, so added rows still show Added after a successful save.
                For Each row As DataRow In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then _Command.CommandText = _InsertStr.ToString Else _Command.CommandText = _UpdateStr.ToString
                            With _Command.Parameters
                                ' Cleared per row because each row carries its own values and
                                ' @newcode exists only for inserts.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Values come from the row columns of the same name, so the
                                    ' DataTable's column names must match GetColumnName; a DBNull
                                    ' in the row is sent as NULL.
                                    .AddWithValue("@" & Me.GetColumnName(Col), row(Me.GetColumnName(Col)))
                                Next
                                ' Inserts get the @newcode output; updates get the key value from
                                ' PrimaryColumn instead.
                                If row.RowState = DataRowState.Added Then .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output Else .AddWithValue("@" & Me.GetColumnName(PrimaryColumn), row(Me.GetColumnName(PrimaryColumn)))
                            End With
                            _Command.ExecuteNonQuery()
                            ' The new identity is written back into the row's Serial column, so
                            ' the table needs a Serial column even when PrimaryColumn is another
                            ' one. After a later rollback these written values remain in the
                            ' DataTable.
                            If row.RowState = DataRowState.Added Then row.Item(Me.GetColumnName(EnumColumns.Serial)) = _Command.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so the key comes from
                            ' DataRowVersion.Original; DeleteItem receives DBTrans and therefore
                            ' throws into the catch below on failure.
                            DeleteItem(CInt(row(Me.GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not CurrentTrans Then
                    DBTrans.Commit()
                    Con.Close()
                End If
                Return True
            Catch ex As Exception
                LogError(ex, " ::LoanMoves.UpdateDataTable")
                _ReturnedResult = False
                ' Same split as DeleteSomeItems: inside a caller's transaction a new exception
                ' goes up, otherwise this method rolls back the whole batch when its transaction
                ' was begun.
                If CurrentTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            Finally
                If Not CurrentTrans Then
                    DBTrans = Nothing
                    Con.Dispose()
                End If
            End Try

        End Using
        Return _ReturnedResult
    End Function
#End Region

#Region "GetListDataObj"
    ''' <summary>
    ''' Returns some rows in the database in a form of a list of Data objects
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of LoanMoveInfo)
        Dim ReturnedList As New List(Of LoanMoveInfo)
        Try

            ' No random order and no transaction are used, and only Tables(0) is read, so the
            ' RowsCount table of a paged call is ignored. If GetDataTable fails it returns no
            ' tables, Tables(0) throws, and this method returns Nothing rather than an empty list.
            For Each Row As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim NewObj As New LoanMoveInfo
                ' Only the requested Cols are copied; Cols {Serial, Loan} leaves Movedate at 0 and
                ' every other field at its initial value.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Serial = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Movedate
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Movedate = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Movetext = CType(Row(Me.GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.Safemove
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Safemove = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Loan
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Loan = CType(Row(Me.GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Payment
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Payment = CType(Row(Me.GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Loancode
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Loancode = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Movecode
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Movecode = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Adjustment
                            If Not IsDBNull(Row(Me.GetColumnName(Col))) Then
                                NewObj.Adjustment = CType(Row(Me.GetColumnName(Col)), Integer)
                            End If
                    End Select
                Next
                ReturnedList.Add(NewObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: LoanMoves.GetListDataObj")
            ' Any error, such as a failed cast, discards the rows already built and returns
            ' Nothing.
            ReturnedList = Nothing
        End Try
        Return ReturnedList
    End Function
#End Region

#Region "GetObject"

    ''' <summary>
    ''' Builds a LoanMoveInfo from the arguments only; neither the database nor the DataObj cache is
    ''' touched, and a Movetext of Nothing is stored as given, replacing the field's initial value.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Movetext As String, ByVal Safemove As Integer, ByVal Loan As Decimal, ByVal Payment As Decimal, ByVal Loancode As Integer, ByVal Movecode As Integer, ByVal Adjustment As Integer) As LoanMoveInfo
        Dim retObj As New LoanMoveInfo
        With retObj
            .Serial = Serial
            .Movedate = Movedate
            .Movetext = Movetext
            .Safemove = Safemove
            .Loan = Loan
            .Payment = Payment
            .Loancode = Loancode
            .Movecode = Movecode
            .Adjustment = Adjustment
        End With
        Return retObj
    End Function

#End Region

#Region "Column Properties"

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Movedate. The getter returns the cached row
    ''' when it holds this Serial; otherwise it loads Serial, which also caches that row. UpdateDB
    ''' False changes only the cache, and UpdateInternalObj False writes only the database.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' CheckLoaded receives LoadItem's result together with the Serial asked for. After a
            ' load that found no row, DataObj holds an object with Serial 0, so a later get for
            ' Serial 0 is answered from it without a query.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movedate Else Return CheckLoaded(LoadItem(Serial), Serial).Movedate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Movedate)
                ' Serial is written into the SQL as a literal number while the new value goes in
                ' as a parameter: Serial 42 gives "Update LoanMoves set [Movedate]=@Movedate where
                ' Serial=42".
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        ' Without a transaction each assignment opens and closes its own
                        ' connection, so setting several columns runs several separate updates
                        ' with no atomicity between them.
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is thrown. Otherwise it is
                        ' logged and rethrown, so the cache below never holds a value the
                        ' database did not store.
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Movedate")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cached row with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same rules as Movedate: the getter uses the cached row only when it holds Serial, and a failed
    ''' database write throws, so the cache keeps its old value.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movetext Else Return CheckLoaded(LoadItem(Serial), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Movetext)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    ' SqlClient treats a parameter whose Value is Nothing as not supplied, so
                    ' setting Movetext to Nothing makes the update fail and throw.
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Movetext")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the Movedate pattern for the Safemove column; its catch logs under its own tag, so
    ''' its failures can be told apart from those of the other columns.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Safemove Else Return CheckLoaded(LoadItem(Serial), Serial).Safemove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Safemove)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Safemove")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safemove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern; AddWithValue infers the parameter type from the
    ''' Decimal value, so precision and scale come from the value rather than the column definition.
    ''' </summary>
    Public Property Loan(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Loan Else Return CheckLoaded(LoadItem(Serial), Serial).Loan
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Loan)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Loan")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Loan = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal like Loan; setting Payment changes only this column, in the database and in the
    ''' cache.
    ''' </summary>
    Public Property Payment(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Payment Else Return CheckLoaded(LoadItem(Serial), Serial).Payment
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Payment)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Payment")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Payment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanDeleteLoanAccount_WithExceptionHandling matches this column against its _LoadAccountID,
    ''' so changing a row's Loancode changes which ID's check finds that row.
    ''' </summary>
    Public Property Loancode(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Loancode Else Return CheckLoaded(LoadItem(Serial), Serial).Loancode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Loancode)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Loancode")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Loancode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' CanDeleteLoanAccount_WithExceptionHandling ignores rows whose Movecode equals
    ''' SystemEnums.EnumLoans_and_Cares_MoveCodes.Starting_Balance, so this value decides whether a
    ''' row blocks that check.
    ''' </summary>
    Public Property Movecode(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movecode Else Return CheckLoaded(LoadItem(Serial), Serial).Movecode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Movecode)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Movecode")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Like the other column properties, each set is one single-column UPDATE and leaves the
    ''' remaining eight columns as they are.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Integer, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Adjustment Else Return CheckLoaded(LoadItem(Serial), Serial).Adjustment
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim strsql As New Text.StringBuilder("Update LoanMoves set ")
                Dim _ColName As String = Me.GetColumnName(EnumColumns.Adjustment)
                strsql.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlClient.SqlConnection = Nothing
                Dim CurrentTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    CurrentTrans = True
                End If
                Using _Comm As New SqlClient.SqlCommand(strsql.ToString, Con)
                    strsql = Nothing
                    _Comm.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If CurrentTrans Then _Comm.Transaction = DBTrans Else Con.Open()
                        _Comm.ExecuteNonQuery()
                        If Not CurrentTrans Then Con.Close()
                    Catch ex As Exception
                        If CurrentTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::LoanMoves.Adjustment")
                        Throw
                    Finally
                        If Not CurrentTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Adjustment = value
            End If
        End Set
    End Property

#End Region

#Region "Impact functions"

    ''' <summary>
    ''' Table columns enumerator - used for column names
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Movetext
        Safemove
        Loan
        Payment
        Loancode
        Movecode
        Adjustment
        ''' <summary>
        ''' Maps to an empty name; in Getfilters a criterion with this value writes no column, only
        ''' its operation and value.
        ''' </summary>
        NoColumnName

    End Enum

    ''' <summary>
    ''' Gets a column name from its enumerator
    ''' </summary>
    ''' <param name="Col">Table column</param>
    ''' <returns>Column name</returns>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Names equal the member names, so Case Else is reached only by a value outside the enum,
        ' whose ToString is then its number.
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Safemove : Return "Safemove"
            Case EnumColumns.Loan : Return "Loan"
            Case EnumColumns.Payment : Return "Payment"
            Case EnumColumns.Loancode : Return "Loancode"
            Case EnumColumns.Movecode : Return "Movecode"
            Case EnumColumns.Adjustment : Return "Adjustment"
            Case EnumColumns.NoColumnName : Return ""
            Case Else : Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' One ORDER BY entry: the column and whether it sorts descending.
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
    ''' Creates a Sort SQL string based on an input list of sort columns
    ''' </summary>
    ''' <param name="SortCols">List of Sort columns</param>
    ''' <returns>Sort Qury  string: Order By..., SortColumns list should not be Nothing. If it contains no elements, an empty string is returned</returns>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New System.Text.StringBuilder
        With Str
            ' Nothing or an empty list writes no ORDER BY; {Loan descending, Serial} gives " order
            ' by [Loan] desc,[Serial]".
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each _C As SortColumn In SortCols
                    .Append("[").Append(Me.GetColumnName(_C.Column)).Append("]").Append(IIf(_C.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' The Else belongs to the inner If, so nothing is added when RandomResults is False.
            ' newid() yields a new value per row, so ordering by it shuffles; it follows any sort
            ' columns as the last key, or stands alone as " order by newid() ".
            If RandomResults Then If Str.Length > 0 Then .Append(",").Append("newid()") Else .Append(" order by newid() ")
        End With

        Return Str.ToString
    End Function

    ''' <summary>
    ''' One WHERE condition as Getfilters reads it: column, value type, value, operation, the And/Or
    ''' joiner written before it, an optional bracket, and for Contains the joiner placed between
    ''' search words.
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
        ''' By default a criterion is joined with And_, carries no bracket, and joins Contains words
        ''' with And_.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub

    End Class

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim Str As New System.Text.StringBuilder
        ' Filters of Nothing yields an empty string, leaving only the Serial<>0 test.
        If Not IsNothing(Filters) Then
            With Str
                Dim IncludeItem As Boolean = True
                For Each Cr As Criteria In Filters

                    ' Reset for every criterion, so only a disabled range of the current item can
                    ' exclude it.
                    IncludeItem = True

                    ' A RangeValues criterion whose RangeInfo has Enable False is left out
                    ' entirely, together with its joiner and any OpenBracket or CloseBracket it
                    ' carries.
                    If Cr.DataType = SoftexDAO.EnumDataType.RangeValues AndAlso Not IsNothing(Cr.KeyValue) Then
                        IncludeItem = CType(Cr.KeyValue, RangeInfo).Enable
                    End If
                    If IncludeItem Then

                        ' The joiner comes before any bracket, so " and (" opens a group that is
                        ' joined with And.
                        Select Case Cr.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_ : 'Do nothing
                        End Select

                        Select Case Cr.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select

                        Select Case Cr.Operation
                            ' For Contains the operation text is written before the column, as a
                            ' call: operation, "(", column, ", ", value, ")".
                            Case EnumOperation.Contains : .Append(GetOperation(Cr.Operation)).Append("(")
                        End Select

                        ' NoColumnName writes nothing here, leaving only the operation and value.
                        Select Case Cr.ColName
                            Case EnumColumns.NoColumnName
                            Case Else : .Append(Me.GetColumnName(Cr.ColName))
                        End Select

                        Select Case Cr.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            ' NO_Operation writes no operation text between column and value.
                            Case EnumOperation.NO_Operation
                            Case Else : .Append(GetOperation(Cr.Operation))
                        End Select

                        Select Case Cr.DataType
                            Case EnumDataType.Txt
                                Select Case Cr.Operation
                                    Case EnumOperation.Contains
                                        ' Txt values are sent as parameters named after their
                                        ' column and numbered by their place in PList, so two Txt
                                        ' criteria on one column get distinct names. For Contains,
                                        ' the value is first rewritten by GetSearchQuery.
                                        PList.Add(New SqlClient.SqlParameter("@" & Me.GetColumnName(Cr.ColName) & PList.Count, Me.GetSearchQuery(Cr.KeyValue.ToString, Cr.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlClient.SqlParameter("@" & Me.GetColumnName(Cr.ColName) & PList.Count, Cr.KeyValue.ToString))
                                End Select
                                ' The count after the Add, minus one, names the parameter just
                                ' added; a Txt criterion on Loan followed by one on Movetext gives
                                ' @Loan0 and @Movetext1.
                                .Append("@").Append(Me.GetColumnName(Cr.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CType(Cr.KeyValue, List(Of Integer))))

                            Case EnumDataType.Int
                                ' Int and list values are written into the SQL text itself, not
                                ' passed as parameters.
                                .Append(CType(Cr.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If IncludeItem Then
                                    Dim Rang As RangeInfo = CType(Cr.KeyValue, RangeInfo)
                                    ' Range values follow the operation text as "From And To", one
                                    ' parameter each, for example "@Movedate0 And @Movedate1".
                                    PList.Add(New SqlClient.SqlParameter("@" & Me.GetColumnName(Cr.ColName) & PList.Count, Rang.FromValue))
                                    PList.Add(New SqlClient.SqlParameter("@" & Me.GetColumnName(Cr.ColName) & PList.Count, Rang.ToValue))
                                    Str.Append("@").Append(Me.GetColumnName(Cr.ColName)).Append(PList.Count - 2).Append(" And @").Append(Me.GetColumnName(Cr.ColName)).Append(PList.Count - 1)
                                    Rang = Nothing
                                End If
                            Case EnumDataType.No_DATA
                                'Do Nothing
                            Case Else
                                ' Any other data type sends KeyValue as an untyped parameter, and
                                ' SqlClient infers the SQL type from the .NET value.
                                PList.Add(New SqlClient.SqlParameter("@" & Me.GetColumnName(Cr.ColName) & PList.Count, Cr.KeyValue))
                                .Append("@").Append(Me.GetColumnName(Cr.ColName)).Append(PList.Count - 1)
                        End Select

                        Select Case Cr.Operation
                            ' Closes the call opened before the column for Contains.
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case Cr.Position
                            ' Brackets are not counted, so each OpenBracket needs a CloseBracket
                            ' on a later criterion for the SQL to parse.
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next

            End With
        End If
        Return Str.ToString
    End Function

    ''' <summary>
    ''' Parses a string input, adds the Join words (And, OR) when spaces or double quotes exist. Usefull for Full Text Index search.
    ''' </summary>
    ''' <param name="Str">Input string to be searched, eg One Two "Three Four" Five Six =>Becomes (One and Two and "Three near Four" and Five and Six)</param>
    ''' <param name="ContainsType">Sql statements to be joined within a string (And or OR)</param>
    ''' <returns>Sql Search strings</returns>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Trace for One Two "Three Four" Five: the parts are One, Two, "Three, Four", Five; the
        ' third part gets " And " before it and then opens the quote, the fourth gets " near " and
        ' closes it, the fifth gets " And ", giving One And Two And "Three near Four" And Five.
        Dim _strSQL As New System.Text.StringBuilder
        ' Splits on spaces and drops empty entries, so runs of spaces act as one; an empty or
        ' all-space input gives no parts and an empty result.
        Dim StringParts() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Counter As Integer = 0
        Dim OpenDblQuotes As Boolean = False
        With _strSQL
            While Counter < StringParts.Length
                ' The first part gets no joiner.
                If Counter <> 0 Then
                    If OpenDblQuotes Then
                        ' Inside quotes, parts are joined with " near " unless either neighbour is
                        ' a lone quote token; outside quotes And_ and OR_ give " And " and " Or ",
                        ' and any other ContainsType writes no joiner, so the parts run together.
                        If StringParts(Counter - 1) <> """" And StringParts(Counter) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                If (StringParts(Counter).Length - StringParts(Counter).Replace("""", "").Length) Mod 2 = 1 Then
                    ' A token with an odd number of quotes opens or closes a quoted phrase; one
                    ' quoted at both ends does neither. The toggle runs
                    ' after that token's joiner is written, so the first word of a phrase still
                    ' gets And or Or before it.
                    If OpenDblQuotes Then OpenDblQuotes = False Else OpenDblQuotes = True
                End If
                ' The part is appended unchanged, quotes included.
                _strSQL.Append(StringParts(Counter))
                Counter += 1
            End While
        End With
        Return _strSQL.ToString
    End Function

    ''' <summary>
    ''' Truncates noise words from a string
    ''' </summary>
    ''' <param name="s">String to be parsed and its noise words removed</param>
    ''' <returns>Truncated string</returns>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Each listed word is removed only as a whole word (\b on both sides), case-insensitively,
        ' with up to one space on each side; the gap left behind becomes a single space. Single
        ' letters and single digits standing alone go too, while "25" stays, since there is no
        ' word boundary between 2 and 5.
        Dim _Pattern1 As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|" & _
         "because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|" & _
         "get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|" & _
         "might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|" & _
         "since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|" & _
         "too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|" & _
         "your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        Dim _String As String = System.Text.RegularExpressions.Regex.Replace(s, _Pattern1, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses the leftover whitespace runs and Trim drops the ends, so "the loan of May"
        ' becomes "loan May".
        _String = System.Text.RegularExpressions.Regex.Replace(_String, "\s+", " ")
        Return _String.Trim
    End Function
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Only the cached row is dropped; no connection is kept in a field, so nothing else is held
    ''' between calls. The disposing argument is not read.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Check if Account can be deleted"

    ''' <summary>
    ''' Can Delete Loan Account/ Care Account
    ''' </summary>    
    ''' <returns>True If we can delete account/ Fallse An Error Occure/ Account Cannot Be deleted</returns>
    Public Function CanDeleteLoanAccount_WithExceptionHandling(ByVal _LoadAccountID As Integer) As Boolean
        Try
            Dim _Cols As New List(Of EnumColumns), _Filters As New List(Of Criteria)
            _Cols.Add(EnumColumns.Serial)
            ' Two And_ conditions select rows whose Loancode equals _LoadAccountID and whose
            ' Movecode is anything but Starting_Balance; both values are Int criteria and are
            ' written into the SQL as literals.
            _Filters.Add(New Criteria(EnumColumns.Loancode, EnumDataType.Int, _LoadAccountID, EnumOperation.Equal))
            _Filters.Add(New Criteria(EnumColumns.Movecode, EnumDataType.Int, SystemEnums.EnumLoans_and_Cares_MoveCodes.Starting_Balance, EnumOperation.NotEqual))
            ' Only whether any row exists is tested, so the TOP 3 limit does not change the
            ' answer. If GetDataTable fails it returns no tables, Tables(0) throws, and the catch
            ' answers False.
            Using _LoanMovesData As DataTable = Me.GetDataTable(_Cols, _Filters, Nothing, 3).Tables(0)
                ' No row means the account has only starting-balance rows or none at all, and it
                ' is reported as deletable.
                If _LoanMovesData.Rows.Count = 0 Then
                    Return True
                Else
                    Return False
                End If
            End Using
        Catch ex As Exception
            ' Any failure reads as "cannot delete", the same answer as finding a blocking row.
            LogError(ex, " :: @LoanMoves_DAO , Partial .CanDeleteLoanAccount_WithExceptionHandling")
            Return False
        End Try
    End Function

#End Region

End Class
