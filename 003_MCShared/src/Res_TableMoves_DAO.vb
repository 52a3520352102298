' Reads and writes rows of the Res_TableMoves table on SQL Server. LoadItem and the per-column
' indexed properties work on one row by Serial. GetDataTable and GetListDataObj build filtered,
' sorted, grouped or paged SELECTs, and SaveData, UpdateDataTable and the delete methods write
' changes. The properties share one cached row, DataObj, which LoadItem fills and the setters keep
' in step. The single-row, save, delete and table-update methods take an optional SqlTransaction:
' without one they open and close their own connection, and with one they run on its connection
' and leave commit, rollback and closing to the caller. Query text comes from EnumColumns through
' GetColumnName, with Getfilters turning Criteria into a WHERE tail plus SqlParameters and
' GetSortQuery producing the ORDER BY.
Imports System.Data.SqlClient
Imports MC_Shared.Data
Imports MC_Shared.BusinessObjects

''' <summary>
''' Relies on its base class for ConStr, LogError, CheckLoaded and the SaveResult, Result and
''' RangeInfo types. Each method opens a connection for the length of the call or uses the caller's,
''' so an instance holds no open connection between calls, and disposing it only drops the cached
''' row.
''' </summary>
Public Class Res_TableMoves_DAO : Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Single-row cache read by the field property getters, filled by LoadItem and updated by the
    ''' setters when it holds their Serial.
    ''' The getters use it only when its Serial matches the one asked for.
    ''' </summary>
    Private DataObj As Res_TableMoveInfo = Nothing

    ''' <summary>
    ''' One row as plain public fields, one per EnumColumns member except NoColumnName. A new
    ''' instance holds 0 for the numbers, Date's default value for the two times and "" for Remarks
    ''' and Groupkey. LoadItem and GetListDataObj leave these defaults in place for NULL columns and
    ''' for columns that were not selected.
    ''' </summary>
    Public Class Res_TableMoveInfo
        Public Serial As Integer
        Public Restable As Integer
        Public Status As Integer
        Public Itemcode As Integer
        Public Qty As Decimal
        Public Price As Decimal
        Public Document As Integer
        Public Ordertime As Date
        Public Closetime As Date
        Public Salesman As Integer
        Public Remarks As String = ""
        Public Pos As Integer
        Public Groupkey As String = ""
    End Class

#Region "0##################################0 Init "

    ''' <summary>
    ''' Hands the connection string and database name to the base class; the inherited ConStr it
    ''' keeps is what each method here uses when it opens its own connection.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

#End Region

#Region "A##################################A Functions"

    ''' <summary>
    ''' Reads one row by Serial with select * and copies each non-NULL column into a new
    ''' Res_TableMoveInfo. If no row matches, the object comes back blank with Serial 0 rather than
    ''' the requested value, so callers detect a miss by comparing Serial, as
    ''' TransferTableOrderItem_ToAnotherTable_NoExceptionHandling does. On an error it logs and
    ''' returns Nothing. For example, LoadItem(99) with no row 99 caches an object whose Serial is
    ''' 0, so the next getter for 99 goes to the database again.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As Res_TableMoveInfo
        Dim li As New Res_TableMoveInfo()
        Using Cn As New SqlConnection(ConStr)
            ' The column name in the WHERE comes from GetColumnName, while the value travels as
            ' the @Serial parameter.
            Using cmd As New SqlCommand("select * from [Res_TableMoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Cn.Open()
                    Dim Dr As SqlDataReader = cmd.ExecuteReader()
                    If Dr.Read() Then
                        ' Serial is set from the argument, not from the reader, and only once a
                        ' row is found; this is what makes a missing row show up as Serial 0.
                        li.Serial = Serial
                        ' Each column is copied only when it is not DBNull, so a NULL keeps the
                        ' field's default. The reader value is converted to the field's type
                        ' implicitly.
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Restable))) Then li.Restable = Dr(GetColumnName(EnumColumns.Restable))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Status))) Then li.Status = Dr(GetColumnName(EnumColumns.Status))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Itemcode))) Then li.Itemcode = Dr(GetColumnName(EnumColumns.Itemcode))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Qty))) Then li.Qty = Dr(GetColumnName(EnumColumns.Qty))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Price))) Then li.Price = Dr(GetColumnName(EnumColumns.Price))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Document))) Then li.Document = Dr(GetColumnName(EnumColumns.Document))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Ordertime))) Then li.Ordertime = Dr(GetColumnName(EnumColumns.Ordertime))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Closetime))) Then li.Closetime = Dr(GetColumnName(EnumColumns.Closetime))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Salesman))) Then li.Salesman = Dr(GetColumnName(EnumColumns.Salesman))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Remarks))) Then li.Remarks = Dr(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Pos))) Then li.Pos = Dr(GetColumnName(EnumColumns.Pos))
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Groupkey))) Then li.Groupkey = Dr(GetColumnName(EnumColumns.Groupkey))
                    End If
                    Dr.Close()
                    Dr = Nothing
                    Cn.Close()
                Catch ex As Exception
                    LogError(ex, " :: Res_TableMoves.LoadItem")
                    ' A failure while reading discards the half-filled object, so a caller never
                    ' receives a partly loaded row.
                    li = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced by whatever came back, including Nothing after a failed read, so a
        ' failed LoadItem also empties DataObj and the next getter reads from the database.
        If UpdateInternalObj Then
            DataObj = li
        End If
        Return li
    End Function

    Public Function SaveData(
        ByVal Serial As Integer,
        ByVal Restable As Integer,
        ByVal Status As Integer,
        ByVal Itemcode As Integer,
        ByVal Qty As Decimal,
        ByVal Price As Decimal,
        ByVal Document As Integer,
        ByVal Salesman As Integer,
        ByVal Remarks As String,
        ByVal Pos As Integer,
        ByVal Groupkey As String,
        Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Result As New SaveResult()
        Dim Cn As SqlConnection = Nothing
        Dim UsingExistingTransaction As Boolean = False
        ' A passed transaction decides the connection: the command runs on DBTrans.Connection,
        ' which the caller has already opened, and this method neither opens nor closes it.
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UsingExistingTransaction = True
        End If

        Using Cmd = New SqlCommand("AddRes_TableMove", Cn)
            Cmd.CommandType = CommandType.StoredProcedure
            With Cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Restable), Restable)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty), Qty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Price), Price)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                .AddWithValue("@" & GetColumnName(EnumColumns.Salesman), Salesman)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Pos), Pos)
                .AddWithValue("@" & GetColumnName(EnumColumns.Groupkey), Groupkey)
                ' The output parameter is added on every call but read only when Serial is 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' SqlClient requires a command on a connection with a pending local transaction to
            ' carry that transaction, so it is attached here before execution.
            If UsingExistingTransaction Then
                Cmd.Transaction = DBTrans
            End If

            Try
                ' Open sits inside the Try, so a failed Open is also logged and returned as
                ' Error_.
                If Not UsingExistingTransaction Then Cn.Open()
                Cmd.ExecuteNonQuery()
                ' With Serial 0 the value of @newcode replaces Serial and becomes the result's
                ' serial; for example, if the procedure sets @newcode to 57, the result carries
                ' 57. A non-zero Serial is returned as passed in. The output value is converted to
                ' Integer implicitly.
                If Serial = 0 Then Serial = Cmd.Parameters("@newcode").Value
                If Not UsingExistingTransaction Then Cn.Close()
                Result.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Res_TableMoves.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index. It is reported as
                ' SavedBefore with serial 0, while every other SQL error becomes Error_.
                If ex.Number = 2601 Then
                    Result.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Result.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch Ex As Exception
                LogError(Ex, " ::Res_TableMoves.SaveData")
                Result.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; a caller's transaction
                ' connection stays open for the caller's next step.
                If Not UsingExistingTransaction Then Cn.Dispose()
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Status DeleteItem returns when it runs on its own connection; with a caller's transaction a
    ''' failure throws instead of returning Error_.
    ''' </summary>
    Public Enum EnumDeleteRes_TableMove
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' Deletes the row with the given Serial by a plain DELETE. The affected row count is not
    ''' checked, so a Serial with no row also reports Success. Without a transaction, failures are
    ''' logged and return Error_. With one, they are logged and an Exception without the original
    ''' detail is thrown, so the enclosing caller's Catch can roll back. The list DeleteSomeItems
    ''' and UpdateDataTable depend on that throw to abort their transactions.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteRes_TableMove
        Dim Result As EnumDeleteRes_TableMove
        Dim Cn As SqlConnection = Nothing
        Dim UsingExistingTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UsingExistingTransaction = True
        End If

        Using Cmd = New SqlCommand("DELETE FROM Res_TableMoves WHERE Serial=@Serial", Cn)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If UsingExistingTransaction Then
                    Cmd.Transaction = DBTrans
                Else
                    Cn.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not UsingExistingTransaction Then Cn.Close()
                Result = EnumDeleteRes_TableMove.Success
            Catch Ex As Exception
                LogError(Ex, " ::Res_TableMoves.DeleteItem")
                If UsingExistingTransaction Then
                    ' The original exception only reaches the log; the thrown Exception just
                    ' signals failure to the transaction's owner.
                    Throw New Exception()
                Else
                    Result = EnumDeleteRes_TableMove.Error_
                End If
            Finally
                If Not UsingExistingTransaction Then Cn.Dispose()
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Deletes each Serial in the list through DeleteItem inside one transaction. Because DBTrans
    ''' is always set by the time DeleteItem runs, DeleteItem throws on any failure, and that throw
    ''' lands in the Catch here. With its own transaction, a failure rolls back every delete already
    ''' done and returns False, while an empty list commits nothing and returns True. With a
    ''' caller's transaction, failure is thrown and rollback is left to the caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim Cn As SqlConnection = Nothing
        Dim UsingExistingTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UsingExistingTransaction = True
        End If
        Try
            If Not UsingExistingTransaction Then
                Cn.Open()
                ' With no transaction passed, this overload opens its own. DBTrans is ByRef, so a
                ' variable the caller passed as Nothing receives this transaction object. By the
                ' time the method returns, that transaction has been committed or rolled back and
                ' the variable is Nothing again.
                DBTrans = Cn.BeginTransaction
            End If
            ' Deletes run in list order. A duplicate Serial simply deletes nothing the second time
            ' and still counts as success.
            For Each Serial As Integer In Serials
                If DeleteItem(Serial, DBTrans) <> EnumDeleteRes_TableMove.Success Then
                    Throw New Exception()
                End If
            Next
            If Not UsingExistingTransaction Then
                ' Commit happens only after every DeleteItem succeeded, so the list is removed all
                ' or nothing.
                DBTrans.Commit()
                DBTrans = Nothing
                Cn.Close()
            End If
            Result = True
        Catch ex As Exception
            LogError(ex, " ::Res_TableMoves.DeleteSomeItems")
            Result = False
            If UsingExistingTransaction Then
                Throw New Exception()
            Else
                ' DBTrans is still Nothing when Open or BeginTransaction itself failed, so
                ' Rollback is guarded.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Cn.Dispose()
            End If
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Finds the Serials matching Filters with a GetDataTable query that selects only Serial, then
    ''' deletes them through the list overload. DBTrans is passed to both calls, so with a caller's
    ''' transaction the select sees the transaction's own changes and both steps share it. If the
    ''' select fails without a transaction, GetDataTable returns a DataSet with no tables and this
    ''' returns False; with a transaction it throws instead. No matching rows gives an empty list,
    ''' which the list overload treats as success.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)

        Dim Serials As New List(Of Integer)
        ' No paging, limit, sort or grouping is asked for, so the text is select Serial From
        ' [Res_TableMoves] where Serial<>0 followed by the filter fragments.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            ' Serial is read by column name from table d0, the first result set.
            Serials.Add(CType(Row(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then
            Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Builds one SELECT on Res_TableMoves from the requested columns, the Criteria filters and
    ''' optional GROUP BY and ORDER BY, runs it, and returns the result sets as tables d0, d1 and so
    ''' on in a DataSet named D. With RowNumber enabled the query is paged through a common table
    ''' expression, and a second result set holds the total row count. Without a transaction, errors
    ''' are logged and the DataSet is returned as filled so far, with no tables when the query
    ''' failed outright. With a transaction, the error is rethrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria),
        Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing,
        Optional ByVal ResultsCount As Integer = 0,
        Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
        Optional ByVal RandomResults As Boolean = False,
        Optional ByVal GroupBy As List(Of EnumColumns) = Nothing,
        Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SQLStr As New System.Text.StringBuilder()
        Dim PList As New List(Of SqlParameter)
        Dim IsDynamicRowNumberSet As Boolean = False

        ' Paging is on only when RowNumber is given and its Enable flag is set; otherwise
        ' RowNumber is ignored.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then IsDynamicRowNumberSet = True

        With SQLStr
            If IsDynamicRowNumberSet Then
                ' The paged form wraps the select in with tbl as (...), so the outer query can
                ' filter and order by the computed row number.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, a ResultsCount above 0 becomes TOP; for 5 the text begins select
                ' top 5 before the columns. In the paged form TOP goes on the outer query instead,
                ' where it limits the page after the range filter.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            ' Each column is followed by a comma. In the paged form that last comma is needed
            ' before Row_number; in the plain form the trailing one is removed below.
            For Each Col In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If IsDynamicRowNumberSet Then
                .Append("Row_number() over ( order by ")

                Dim IsOrderSet As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with order by; cutting off that
                        ' prefix leaves only the list for the OVER clause, for example [Qty]
                        ' desc,newid() when RandomResults is set. With no sort columns,
                        ' RandomResults has no effect on the paged order.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsOrderSet = False
                    End If
                Else
                    IsOrderSet = False
                End If

                'will order by the sort columns, if those columns are not provided then
                'will order by the serial and if not found will order by the first column provided
                'in the sql parameters sent to this function. Anyway order by is required to use row_Number
                'command in sql server
                If Not IsOrderSet Then
                    ' Because EnumColumns contains Serial, this search succeeds and the row number
                    ' is ordered by serial, unless a group by leaves serial out.
                    Dim Names() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For m As Integer = 0 To Names.Length - 1
                        If Names(m).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsOrderSet = True
                            Exit For
                        End If
                    Next
                    If Not IsOrderSet Then
                        ' This fallback applies when GroupBy leaves Serial out: the first
                        ' requested column orders the row numbers, so Cols must hold at least one
                        ' column on this path.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The row number is exposed as column RowNumber, which the outer query filters and
                ' orders by.
                .Append(") as 'RowNumber'")
            Else
                ' Only the plain form removes the trailing comma, because in the paged form the
                ' Row_number expression ends the column list.
                .Remove(.Length - 1, 1) 'remove last comma 
            End If

            ' Serial<>0 gives the WHERE a fixed first condition and excludes rows with Serial 0.
            ' Each fragment from Getfilters can therefore begin with its own and or or.
            .Append(" From [Res_TableMoves] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters appends the parameters it creates to PList, and they are copied onto the
            ' command below.
            .Append(Getfilters(Filters, PList))

            ' GroupBy columns are written unbracketed in the order given. SQL Server accepts the
            ' query only if every selected column is grouped or aggregated.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each ColName In GroupBy
                    .Append(GetColumnName(ColName)).Append(",")
                Next
                .Remove(.Length - 1, 1) 'remove last comma 
            End If

            If Not IsDynamicRowNumberSet Then
                ' In the plain form the ORDER BY, if any, goes last. With no sort columns and no
                ' RandomResults it is empty and the row order is not defined.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")")
                .Append("select ")
                ' tblquery captures everything built so far, the whole with tbl as (...)select
                ' prefix, so it can be repeated to start the count statement.
                Dim tblquery As String = .ToString()
                If (ResultsCount > 0) Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable = True Then
                    ' BETWEEN includes both ends, and both bounds pass through CInt: FromValue 11
                    ' and ToValue 20 return rows numbered 11 to 20, ten rows unless ResultsCount
                    ' is smaller.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement follows the semicolon: the same CTE, then count(*) as
                ' RowsCount. For Cols holding only Serial and a range of 1 to 10 the batch reads
                ' with tbl as (select Serial,Row_number() over ( order by serial) as 'RowNumber'
                ' From [Res_TableMoves] where Serial<>0 )select  * from tbl where RowNumber
                ' between 1 and 10 order by RowNumber; then the same prefix and select  count(*)
                ' as RowsCount from tbl. Table d0 holds the page and d1 one row with the filtered
                ' total.
                .Append(";").Append(tblquery).Append(" count(*) as RowsCount from tbl")
                tblquery = Nothing
            End If
        End With
        Dim Adp As SqlDataAdapter
        Dim Ds As New DataSet("D")

        Dim Cn As SqlConnection = Nothing
        ' With a transaction the query runs on that transaction's connection, so it sees the
        ' changes the transaction has made.
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Dim Cmd As New SqlCommand(SQLStr.ToString(), Cn)
        Try
            SQLStr = Nothing
            ' The parameters Getfilters created move onto the command. Their names do not clash
            ' within one call, because each name includes PList's running count.
            If PList.Count > 0 Then
                For Each Param As SqlParameter In PList
                    Cmd.Parameters.Add(Param)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                Cmd.Transaction = DBTrans
            End If
            Adp = New SqlDataAdapter(Cmd)
            Try
                ' Fill opens a closed connection and closes it again afterwards, which is why no
                ' Open call appears. A transaction's connection is already open, and Fill leaves
                ' it as it found it.
                Adp.Fill(Ds)
                For i As Integer = 0 To Ds.Tables.Count - 1
                    ' Tables are renamed d0, d1 and so on in result order; the callers in this
                    ' class read Tables(0).
                    Ds.Tables(i).TableName = "d" & i
                Next
            Catch Ex As Exception
                LogError(Ex, " ::Res_TableMoves.GetDataTable")
                If Not IsNothing(DBTrans) Then
                    ' With a transaction the error is rethrown so the caller can roll back. The
                    ' new Exception's message is the original's full ToString text, stack trace
                    ' included.
                    Throw New Exception(Ex.ToString())
                End If
            Finally
                If Adp IsNot Nothing Then Adp.Dispose()
            End Try
        Finally
            If Cmd IsNot Nothing Then Cmd.Dispose()
        End Try

        Return Ds
    End Function

    ''' <summary>
    ''' Writes every changed row of Tablex in one transaction. Columns lists the columns written in
    ''' both INSERT and UPDATE, and PrimaryColumn is the key used in UPDATE. DELETE goes by Serial.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean

        ' Both statements are built once, before any row is read, and are reused for every row.
        ' For Columns Restable and Qty with PrimaryColumn Serial they become Insert Into
        ' Res_TableMoves ([Restable],[Qty]) values (@Restable,@Qty); set @newcode=@@identity and
        ' Update Res_TableMoves set Restable=@Restable,Qty=@Qty where Serial=@Serial.
        Dim Insert As New System.Text.StringBuilder("Insert Into Res_TableMoves (")
        Dim Update As New System.Text.StringBuilder("Update Res_TableMoves set ")
        Dim ParamString As New System.Text.StringBuilder()
        For Each Column In Columns
            Insert.Append("[").Append(GetColumnName(Column)).Append("]").Append(",")
            If ParamString.Length <> 0 Then ParamString.Append(",")
            ParamString.Append("@").Append(GetColumnName(Column))
            Update.Append(GetColumnName(Column)).Append("=@").Append(GetColumnName(Column)).Append(",")
        Next
        Insert.Remove(Insert.Length - 1, 1) 'remove last comma 
        ' @@identity returns the last identity value generated on the connection, and it comes
        ' back through the output parameter @newcode for the added row.
        Insert.Append(") values (").Append(ParamString.ToString()).Append("); set @newcode=@@identity")
        ParamString = Nothing
        Update.Remove(Update.Length - 1, 1) 'remove last comma 
        Update.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Cn As SqlConnection = Nothing
        Dim UsingExistingTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            UsingExistingTransaction = True
        End If
        Using Cmd As New SqlCommand("", Cn)
            Try
                If Not UsingExistingTransaction Then
                    Cn.Open()
                    ' As in the list DeleteSomeItems, the ByRef DBTrans carries this method's own
                    ' transaction until it commits or rolls back.
                    DBTrans = Cn.BeginTransaction()
                End If
                Cmd.Transaction = DBTrans
                ' Rows are written in table order. Unchanged and Detached rows match no Case and
                ' are skipped.
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                Cmd.CommandText = Insert.ToString()
                            Else
                                Cmd.CommandText = Update.ToString()
                            End If
                            With Cmd.Parameters
                                ' The parameters are cleared for each row, because one command is
                                ' reused for inserts and updates that need different parameter
                                ' sets.
                                .Clear()
                                For Each Col In Columns
                                    ' Values come from the row's current version by column name,
                                    ' so Tablex must have a column named as GetColumnName returns
                                    ' for each entry in Columns.
                                    .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' An update adds the key as a parameter named after
                                    ' PrimaryColumn, to match the where clause built above.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Cmd.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' The new Serial is written back into the added row, so after the
                                ' call the DataTable holds the keys the database assigned. This
                                ' method never calls AcceptChanges, so the row stays in the Added
                                ' state.
                                Row(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so Serial comes from
                            ' its Original version. DeleteItem runs in this transaction and throws
                            ' on failure; the status it returns is not examined.
                            DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not UsingExistingTransaction Then
                    ' All rows commit together, and any exception before this point rolls back
                    ' every row written so far.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Cn.Close()
                End If
                Result = True
            Catch Ex As Exception
                LogError(Ex, " ::Res_TableMoves.UpdateDataTable")
                Result = False
                If UsingExistingTransaction Then
                    Throw New Exception()
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Cn.Dispose()
                End If
            End Try
        End Using
        Return Result
    End Function



#End Region

#Region "B##################################B Helpers"

    ''' <summary>
    ''' Runs GetDataTable with the same columns, filters, paging, limit, sort and grouping, always
    ''' without RandomResults and outside any transaction, and turns each row of the first result
    ''' set into a Res_TableMoveInfo. Only the columns in Cols are copied; the other fields keep
    ''' their defaults. When paging, the RowNumber column and the count table are ignored. If the
    ''' query fails, GetDataTable returns no tables and Tables(0) throws, so the Catch logs the
    ''' error and returns Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria),
                                   Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing,
                                   Optional ByVal ResultsCount As Integer = 0,
                                   Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                   Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Res_TableMoveInfo)
        Dim Result As New List(Of Res_TableMoveInfo)
        Try
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim obj As New Res_TableMoveInfo()
                For Each Col In Cols
                    ' Columns are matched by enum member, not by position, so Cols may list them
                    ' in any order.
                    Select Case Col
                        Case EnumColumns.Serial
                            ' Each value is converted with CType to the field's type, and a NULL
                            ' leaves the default.
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Serial = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Restable
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Restable = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Status = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Itemcode = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Qty
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Qty = CType(Row(GetColumnName(Col)), Decimal)

                        Case EnumColumns.Price
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Price = CType(Row(GetColumnName(Col)), Decimal)

                        Case EnumColumns.Document
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Document = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Ordertime
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Ordertime = CType(Row(GetColumnName(Col)), Date)

                        Case EnumColumns.Closetime
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Closetime = CType(Row(GetColumnName(Col)), Date)

                        Case EnumColumns.Salesman
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Salesman = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Remarks = CType(Row(GetColumnName(Col)), String)

                        Case EnumColumns.Pos
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Pos = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Groupkey
                            If Not IsDBNull(Row(GetColumnName(Col))) Then obj.Groupkey = CType(Row(GetColumnName(Col)), String)


                    End Select
                Next
                Result.Add(obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Res_TableMoves.GetListDataObj")
            Result = Nothing
        End Try
        Return Result
    End Function

    ''' <summary>
    ''' Builds a Res_TableMoveInfo from its arguments alone; it neither reads the database nor
    ''' touches DataObj.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Restable As Integer, ByVal Status As Integer, ByVal Itemcode As Integer, ByVal Qty As Decimal, ByVal Price As Decimal, ByVal Document As Integer, ByVal Ordertime As Date, ByVal Closetime As Date, ByVal Salesman As Integer, ByVal Remarks As String, ByVal Pos As Integer, ByVal Groupkey As String) As Res_TableMoveInfo
        Dim Result As New Res_TableMoveInfo()
        With Result
            .Serial = Serial
            .Restable = Restable
            .Status = Status
            .Itemcode = Itemcode
            .Qty = Qty
            .Price = Price
            .Document = Document
            .Ordertime = Ordertime
            .Closetime = Closetime
            .Salesman = Salesman
            .Remarks = Remarks
            .Pos = Pos
            .Groupkey = Groupkey
        End With
        Return Result
    End Function

#Region "From to ALl Columns"
    ''' <summary>
    ''' Names the table's columns for every query builder in the class, and GetColumnName maps each
    ''' one to its SQL name. NoColumnName maps to an empty name, which lets a Criteria carry no
    ''' column. The member Serial must stay in this enum, because the row-number fallback in
    ''' GetDataTable finds it by name.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Restable
        Status
        Itemcode
        Qty
        Price
        Document
        Ordertime
        Closetime
        Salesman
        Remarks
        Pos
        Groupkey
        NoColumnName
    End Enum


#Region ""

    ''' <summary>
    ''' As the Default property, dao(serial) reads or writes Restable directly. Serial selects the
    ''' row. UpdateDB False changes only the cache, and UpdateInternalObj False leaves the cache
    ''' alone even for its own Serial. Only the setter uses DBTrans; the getter always reads through
    ''' LoadItem on a new connection.
    ''' </summary>
    Default Public Property Restable(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' The getter returns the cached DataObj when it holds the requested Serial. Otherwise
            ' LoadItem reads the row and stores it as the new cache. A failed load returns Nothing,
            ' and CheckLoaded then throws.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Restable
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Restable
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Restable)
                ' Only the new value is a parameter; Serial is an Integer appended as a literal.
                ' For Serial 42 the text is Update Res_TableMoves set [Restable]=@Restable where
                ' Serial=42.
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        ' A Serial with no row updates nothing and raises no error, because the
                        ' affected row count is not checked.
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        ' Inside a transaction the failure is thrown so the caller can roll back.
                        ' Without one, the error is logged and then rethrown.
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Restable")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            ' The cache is updated after the Try, so a failed database write, which throws, never
            ' reaches it.
            If UpdateInternalObj Then
                ' A setter on an empty cache, or one holding another Serial, leaves the cache as
                ' it is; the next getter for that Serial loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Restable = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' Same read and write rules as Restable: a cached object is used and updated only for its own
    ''' Serial.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Status)
                ' The statement has the same shape as Restable's; for Serial 7 it reads Update
                ' Res_TableMoves set [Status]=@Status where Serial=7.
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Status")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' Itemcode under the Restable rules: it is read through DataObj or LoadItem and written as one
    ''' column by Serial. Write errors are rethrown, not returned.
    ''' </summary>
    Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Itemcode)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Itemcode")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' A Decimal column under the Restable rules. The getter returns the cached value, which
    ''' matches the database only as long as every write to this Serial went through this instance.
    ''' </summary>
    Public Property Qty(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Qty)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Qty")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' A Decimal column with the same cache-then-LoadItem read and the same single-column UPDATE by
    ''' Serial as Restable.
    ''' </summary>
    Public Property Price(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Price
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Price
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Price)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Price")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Price = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' An Integer column under the Restable read and write rules.
    ''' </summary>
    Public Property Document(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Document
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Document
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Document)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Document")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' A Date column under the Restable rules. When the column was NULL at load time the getter
    ''' returns Date's default value, because LoadItem skips NULL columns.
    ''' </summary>
    Public Property Ordertime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Ordertime
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Ordertime
            End If
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Ordertime)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Ordertime")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Ordertime = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' A Date column under the Restable rules. CloseTableItemOrder_NoExceptionHandling also sets
    ''' this column, using the server clock and bypassing every instance's cache, so a cached
    ''' Closetime can differ from the row after that call.
    ''' </summary>
    Public Property Closetime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Closetime
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Closetime
            End If
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Closetime)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Closetime")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Closetime = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' An Integer column under the Restable read and write rules.
    ''' </summary>
    Public Property Salesman(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Salesman
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Salesman
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Salesman)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Salesman")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salesman = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' Same read and write rules as Restable. A blank object starts with Remarks "".
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Remarks)
                ' The text is sent as a parameter, not spliced into the SQL, so quotes in the
                ' remarks need no escaping.
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Remarks")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' An Integer column under the Restable read and write rules.
    ''' </summary>
    Public Property Pos(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Pos
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Pos
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Pos)
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Pos")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Pos = value
            End If
        End Set
    End Property
#End Region

#Region ""

    ''' <summary>
    ''' Same read and write rules as Restable. A blank object starts with Groupkey "".
    ''' </summary>
    Public Property Groupkey(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Groupkey
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Groupkey
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sb As New System.Text.StringBuilder("Update Res_TableMoves set ")
                Dim ColNAme As String = GetColumnName(EnumColumns.Groupkey)
                ' Like Remarks, the string value goes in as the @Groupkey parameter, while Serial
                ' is appended as a literal.
                sb.Append("[").Append(ColNAme).Append("]=@").Append(ColNAme).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlConnection = Nothing
                Dim UsingExistingTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    UsingExistingTransaction = True
                End If
                Using Cmd As New SqlCommand(sb.ToString(), Cn)
                    sb = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColNAme, value)
                    Try
                        If UsingExistingTransaction Then
                            Cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not UsingExistingTransaction Then Cn.Close()
                    Catch Ex As Exception
                        If UsingExistingTransaction Then
                            Throw New Exception(Ex.Message, Ex)
                        Else
                            LogError(Ex, " ::Res_TableMoves.Groupkey")
                            Throw
                        End If
                    Finally
                        If Not UsingExistingTransaction Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Groupkey = value
            End If
        End Set
    End Property
#End Region
#End Region

    ''' <summary>
    ''' Maps each EnumColumns member to its column name, which here equals the member's name;
    ''' NoColumnName gives an empty string. Case Else returns the enum name, so a member added
    ''' without its own Case still yields its own name.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Restable : Return "Restable"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Qty : Return "Qty"
            Case EnumColumns.Price : Return "Price"
            Case EnumColumns.Document : Return "Document"
            Case EnumColumns.Ordertime : Return "Ordertime"
            Case EnumColumns.Closetime : Return "Closetime"
            Case EnumColumns.Salesman : Return "Salesman"
            Case EnumColumns.Remarks : Return "Remarks"
            Case EnumColumns.Pos : Return "Pos"
            Case EnumColumns.Groupkey : Return "Groupkey"
            Case EnumColumns.NoColumnName : Return ""
            Case Else : Return Col.ToString()
        End Select
    End Function


    ''' <summary>
    ''' Builds the ORDER BY tail with a leading space. Each sort column is bracketed and gets desc
    ''' when IsDesc is set, and newid() goes last when random order is asked for. Qty descending
    ''' then Serial gives order by [Qty] desc,[Serial]; random order with no columns gives order by
    ''' newid(); neither gives an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New System.Text.StringBuilder()
        With Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1) 'remove last comma 
            End If
            If RandomResults Then
                ' newid() yields a new GUID for each row, so sorting on it shuffles the rows.
                ' After explicit columns it only orders rows whose earlier sort values are equal.
                If Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Str.ToString()
    End Function

    ''' <summary>
    ''' Turns Criteria into WHERE text that follows GetDataTable's Serial&lt;&gt;0 condition and
    ''' adds SqlParameters to PList. For each filter it writes, in order, the and or or joiner, an
    ''' opening bracket, the column with its operator, the value, and a closing bracket, so the
    ''' caller must set joiners and brackets across filters to form valid SQL. Int and ListOfInteger
    ''' values go into the text itself; Txt, RangeValues and other types become parameters. Nothing
    ''' in gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Str As New System.Text.StringBuilder()
        If Not IsNothing(Filters) Then
            With Str
                Dim FiltersAreValid As Boolean = True
                For Each Filter As Criteria In Filters
                    FiltersAreValid = True
                    ' A RangeValues filter whose RangeInfo has Enable off is dropped whole, joiner
                    ' and brackets included, so a bracket placed on such a filter disappears with
                    ' it.
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        FiltersAreValid = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If FiltersAreValid Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' A Contains filter is written like a function call: the operator
                                ' text from GetOperation and an opening bracket here, then the
                                ' column, a comma, the value, and the closing bracket after the
                                ' value.
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        Select Case Filter.ColName
                            ' NoColumnName writes no column, so a filter can carry only a bracket
                            ' or a value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Dim ParamName As String = "@" & GetColumnName(Filter.ColName) & PList.Count
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' A Txt value becomes a parameter named "@" plus the
                                        ' column name plus its position in PList, so two Txt
                                        ' filters on the same column get distinct names.
                                        PList.Add(New SqlParameter(ParamName, GetSearchQuery(Filter.KeyValue.ToString(), Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(ParamName, Filter.KeyValue.ToString()))
                                End Select
                                .Append(ParamName)
                            Case EnumDataType.ListOfInteger
                                ' A list of integers is written inline as the text
                                ' GetSerialsStrFromList returns, with no parameters.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' The value goes through CInt and is written into the SQL as a
                                ' number, for example 2, rather than as a parameter.
                                .Append(CInt(Filter.KeyValue))
                            Case EnumDataType.RangeValues
                                If FiltersAreValid Then
                                    Dim RawValue As RangeInfo = CType(Filter.KeyValue, RangeInfo)
                                    ' This writes two parameters, "@From And @To". The operator text
                                    ' before it comes from GetOperation.
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, RawValue.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, RawValue.ToValue))
                                    Str.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    RawValue = Nothing
                                End If

                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type becomes one parameter that carries KeyValue
                                ' unchanged, named @ plus the column name plus PList's count, for
                                ' example @Ordertime3 when three parameters came before it.
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                                .Append(PList(PList.Count - 1).ParameterName)
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return Str.ToString()
    End Function

    ''' <summary>
    ''' Rewrites free search text for a Contains filter. Words outside double quotes are joined with
    ''' And or Or according to ContainsType, and words inside a quoted phrase are joined with near.
    ''' With And_, red wine gives red And wine, and "red wine" gives "red near wine". A quote
    ''' standing alone as a word gets no joiner beside it, so " red " gives "red". The words
    ''' themselves are never changed, only joined.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim i As Integer
        Dim InQuotes As Boolean
        Dim Words() As String
        Dim Sb As New System.Text.StringBuilder()
        ' The text is split on spaces, and the empty words two spaces in a row would produce
        ' are dropped.
        Words = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        i = 0
        InQuotes = False
        With Sb
            While i < Words.Length
                If i <> 0 Then
                    If InQuotes Then
                        ' Inside a phrase, near is left out when either neighbour is a bare quote,
                        ' so the quote sits directly against its word.
                        If Not Words(i - 1) = """" And Not Words(i) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside quotes, any ContainsType other than And_ or OR_ writes no
                        ' joiner.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' A word with an odd number of quotes flips the in-quotes state. A word with quotes
                ' at both ends leaves it as it was, because it enters and leaves on the same word.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InQuotes Then
                        InQuotes = False
                    Else
                        InQuotes = True
                    End If
                End If
                Sb.Append(Words(i))
                i += 1
            End While
        End With
        Return Sb.ToString()
    End Function

    ''' <summary>
    ''' Removes common English words, digits and single letters from text, ignoring case, then
    ''' collapses runs of whitespace and trims. Each match takes at most one space on either side
    ''' and is replaced by one space, so neighbouring words never run together. For example, In the
    ''' box becomes box, and 2 red wines becomes red wines.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim Cleaned As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' This pass squeezes the doubled spaces left where a removed word stood between two
        ' spaces.
        Cleaned = System.Text.RegularExpressions.Regex.Replace(Cleaned, "\s+", " ")
        Return Cleaned.Trim()
    End Function


#End Region


    ''' <summary>
    ''' One ORDER BY entry for GetSortQuery: a column and whether it sorts descending, with
    ''' ascending as the default.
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
    ''' One WHERE fragment for Getfilters. KeyValue must match DataType: a RangeInfo for
    ''' RangeValues, a List(Of Integer) for ListOfInteger, a value CInt accepts for Int, and for Txt
    ''' any value, whose ToString is used. The full constructor defaults to joining with And_, no
    ''' brackets, and And_ between the words of a Contains search.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        ''' <summary>
        ''' The empty constructor leaves the enum fields at their zero members and KeyValue as a
        ''' plain Object, so callers set every field they need.
        ''' </summary>
        Public Sub New()

        End Sub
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

#Region ""

    ''' <summary>
    ''' moves an open table order item to another table.
    ''' no try catch is used here so the calling function of this function
    ''' must use try catch
    ''' </summary>
    ''' <remarks>can be called in any class so defined here as shared</remarks>
    Public Shared Sub TransferTableOrderItem_ToAnotherTable_NoExceptionHandling(_TableOrderItemSerial As Integer, _ToTable As Integer, _DBTrans As SqlTransaction)
        ' A separate instance is created for the move, so its DataObj is independent of any other
        ' instance's cache. The connection string and database name come from StartupRoutines.DB.
        Using Rm As New Res_TableMoves_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())
            ' LoadItem reads on its own connection, outside _DBTrans.
            Dim Rx As Res_TableMoveInfo = Rm.LoadItem(_TableOrderItemSerial)
            ' A missing row leaves Rx.Serial at 0, which differs from the requested serial and
            ' raises Record Not Found. A failed load returns Nothing, and reading Rx.Serial then
            ' throws instead.
            If _TableOrderItemSerial <> Rx.Serial Then
                Throw New Exception("Record Not Found")
            End If
            ' The Restable setter writes inside _DBTrans and also updates this instance's cache,
            ' which holds the row just loaded; the caller commits or rolls back.
            Rm.Restable(_TableOrderItemSerial, , , _DBTrans) = _ToTable
        End Using

    End Sub


    ''' <summary>
    ''' the changing is done without exception handling so the caller should use try catch
    ''' </summary>
    Public Shared Sub CloseTableItemOrder_NoExceptionHandling(_OrderID As Integer)
        ' Runs on its own connection outside any transaction, so the change takes effect at once.
        ' The close time is the database server's GETDATE(), not the client clock.
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using Cmd As New SqlCommand("update Res_TableMoves set closetime=GETDATE() where serial=@orderSerial", Cn)
                With Cmd.Parameters
                    .AddWithValue("@orderSerial", _OrderID)
                End With
                Cn.Open()
                Cmd.ExecuteNonQuery()
                Cn.Close()
            End Using
        End Using
    End Sub

#End Region

#Region "X##################################X IDisposable Support ####################################X "
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the cached row is released, because the instance holds no connection between calls.
        ' The flag makes a second Dispose do nothing, and the disposing argument is not consulted.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
