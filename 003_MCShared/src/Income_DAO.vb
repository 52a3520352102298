' Maps rows of the Income table to IncomeInfo records and back through SqlClient commands whose
' column names all come from GetColumnName. Reads take one of two paths: LoadItem fetches a single
' row by serial, while GetDataTable assembles a dynamic select from a column list, Criteria
' filters turned into text and @FilterN parameters, sorting, grouping and optional row-number
' paging, which GetListDataObj then maps to IncomeInfo lists. Writes go through SaveData,
' UpdateDataTable, the delete methods and the per-column properties. Every method that takes
' DBTrans uses that transaction's connection without opening or closing it, and otherwise opens
' and disposes its own connection from ConStr. The per-column properties share one cached record,
' DataObj, with LoadItem.
Imports System.Data.SqlClient
Imports SoftexEngine2013

''' <summary>
''' IDisposable here only drops the DataObj cache; connections are created and disposed inside each
''' call rather than kept on the instance.
''' </summary>
Public Class Income_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Both values go to the base constructor; the methods below build their connections from
    ''' ConStr on each call, so an instance holds no open connection between calls.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)

    End Sub
    ''' <summary>
    ''' One cached record for the whole instance, not one per serial. LoadItem replaces it, the
    ''' property setters change it, and Dispose clears it.
    ''' </summary>
    Private DataObj As IncomeInfo = Nothing
    ''' <summary>
    ''' Reads one row by serial with a fresh connection, always outside any transaction. There are
    ''' three outcomes: a found row gives a filled IncomeInfo; no row gives an IncomeInfo with
    ''' Serial 0 and field defaults, not Nothing; an exception is logged and gives Nothing. With
    ''' UpdateInternalObj True, the default, whichever of these is returned becomes the cached
    ''' DataObj, so a failed load also empties the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As IncomeInfo
        Dim Objx As New IncomeInfo()


        Using cn As New SqlClient.SqlConnection(ConStr)
            ' select * returns every column and each is then read by name, so the Income table
            ' must have columns named as GetColumnName returns them; a missing one throws inside
            ' the Try and the method returns Nothing.
            Using cmd As New SqlClient.SqlCommand("select * from [Income] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)

                Try
                    cn.Open()
                    Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    If dr.Read Then
                        ' Serial is set only when a row was read. Example: LoadItem(42) with no
                        ' matching row returns an object whose Serial is 0, so callers can tell a
                        ' miss from a hit by comparing Serial.
                        Objx.Serial = Serial
                        ' Each column is tested for DBNull before assignment, so a NULL keeps the
                        ' IncomeInfo default: 0 for numbers, "" for Movetext, DateTime.MinValue
                        ' for Servernow. The Object from the reader is converted implicitly to the
                        ' field's type; a value that won't convert throws and ends in the Catch.
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Movedate))) Then
                            Objx.Movedate = dr.Item(GetColumnName(EnumColumns.Movedate))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Itype))) Then
                            Objx.Itype = dr.Item(GetColumnName(EnumColumns.Itype))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Movetext))) Then
                            Objx.Movetext = dr.Item(GetColumnName(EnumColumns.Movetext))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Safemove))) Then
                            Objx.Safemove = dr.Item(GetColumnName(EnumColumns.Safemove))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Guard))) Then
                            Objx.Guard = dr.Item(GetColumnName(EnumColumns.Guard))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Bankmove))) Then
                            Objx.Bankmove = dr.Item(GetColumnName(EnumColumns.Bankmove))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Amount))) Then
                            Objx.Amount = dr.Item(GetColumnName(EnumColumns.Amount))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Coin))) Then
                            Objx.Coin = dr.Item(GetColumnName(EnumColumns.Coin))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Coinrate))) Then
                            Objx.Coinrate = dr.Item(GetColumnName(EnumColumns.Coinrate))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Cc))) Then
                            Objx.Cc = dr.Item(GetColumnName(EnumColumns.Cc))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Activity))) Then
                            Objx.Activity = dr.Item(GetColumnName(EnumColumns.Activity))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Servernow))) Then
                            Objx.Servernow = dr.Item(GetColumnName(EnumColumns.Servernow))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Adjustment))) Then
                            Objx.Adjustment = dr.Item(GetColumnName(EnumColumns.Adjustment))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Document))) Then
                            Objx.Document = dr.Item(GetColumnName(EnumColumns.Document))
                        End If

                    End If
                    ' On an exception these closing lines are skipped, but the Using blocks still
                    ' dispose the command and the connection.
                    dr.Close()
                    dr = Nothing
                    cn.Close()
                Catch ex As Exception
                    LogError(ex, " :: Income.LoadItem")
                    Objx = Nothing
                End Try
            End Using
        End Using

        ' Runs after the connection is gone, so the cache changes only once the read has finished
        ' or failed.
        If UpdateInternalObj Then
            Me.DataObj = Objx
        End If
        Return Objx
    End Function

    ''' <summary>
    ''' Inserts a new row when Serial is 0 and otherwise updates the row whose Serial matches;
    ''' Servernow is neither inserted nor updated here. The result carries the row's serial on
    ''' success and 0 on failure. Errors are logged and turned into a result, never thrown, even
    ''' inside a caller's transaction, so a caller must check the result before committing. DataObj
    ''' is not touched, so a cached copy of the same serial keeps its old values.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Itype As Integer, ByVal Movetext As String, ByVal Safemove As Integer,
                             ByVal Guard As Integer, ByVal Bankmove As Integer, ByVal Amount As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal,
                             ByVal Cc As Integer, ByVal Activity As Integer, ByVal Adjustment As Integer,
                             ByVal Document As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim Result As New SaveResult()
        Dim Query As System.Text.StringBuilder
        ' True when the caller's transaction supplies the connection; then this method neither
        ' opens, closes nor disposes it, and the caller's connection must already be open.
        Dim NoNewEditing As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            NoNewEditing = True
        End If
        Query = New System.Text.StringBuilder()
        If Serial = 0 Then
            ' The insert lists every column except Serial and Servernow, and set
            ' @newcode=@@identity hands back the last identity value generated in the session
            ' through the output parameter added below.
            Query.Append("Insert Into Income ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Itype)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Guard)).Append("],[").Append(GetColumnName(EnumColumns.Bankmove)).Append("],[").Append(GetColumnName(EnumColumns.Amount)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Cc)).Append("],[").Append(GetColumnName(EnumColumns.Activity)).Append("],[").Append(GetColumnName(EnumColumns.Adjustment)).Append("],[").Append(GetColumnName(EnumColumns.Document)).Append("]) Values (@Movedate,@Itype,@Movetext,@Safemove,@Guard,@Bankmove,@Amount,@Coin,@Coinrate,@Cc,@Activity,@Adjustment,@Document) set @newcode=@@identity")
        Else
            ' The update writes the same thirteen columns as the insert and matches on the literal
            ' name Serial. Its placeholders are literal text, while the parameter names below are
            ' built from GetColumnName, so both must spell the names alike or execution fails on
            ' an undeclared parameter.
            Query.Append("UPDATE Income SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Itype)).Append("]= @Itype,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Guard)).Append("]= @Guard,[").Append(GetColumnName(EnumColumns.Bankmove)).Append("]= @Bankmove,[").Append(GetColumnName(EnumColumns.Amount)).Append("]= @Amount,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Cc)).Append("]= @Cc,[").Append(GetColumnName(EnumColumns.Activity)).Append("]= @Activity,[").Append(GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment,[").Append(GetColumnName(EnumColumns.Document)).Append("]= @Document where Serial=@Serial")
        End If
        Using cmd As New SqlClient.SqlCommand(Query.ToString, Cn)
            Query = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                ' @Serial is added for both statements; the insert text does not refer to it.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itype), Itype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Guard), Guard)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bankmove), Bankmove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount), Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Activity), Activity)
                .AddWithValue("@" & GetColumnName(EnumColumns.Adjustment), Adjustment)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                ' Declared for both branches but read back only after an insert.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

            End With
            ' SqlClient requires a command on a connection with a pending local transaction to be
            ' enlisted in it, so the transaction is attached before executing.
            If NoNewEditing Then cmd.Transaction = DBTrans

            Try
                If Not NoNewEditing Then Cn.Open()
                cmd.ExecuteNonQuery()
                ' Example: saving with Serial 0 where the database generates identity 57 stores 57
                ' in Serial, and Result.Finish reports 57 with Success; an update reports the
                ' Serial it was given.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If Not NoNewEditing Then Cn.Close()
                Result.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch sqr As SqlException
                LogError(sqr, " ::Income.SaveData")
                ' SQL error number 2601 is reported as SavedBefore; every other SqlException, and
                ' any other exception below, as Error_, both with serial 0.
                If sqr.Number = 2601 Then
                    Result.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Result.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Income.SaveData")
                Result.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; a caller's connection stays
                ' open for the rest of its transaction.
                If Not NoNewEditing Then Cn.Dispose()
            End Try
        End Using

        Return Result
    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial and reports Success whenever the statement runs,
    ''' including when no row matched, since the affected count is not read. Outside a transaction a
    ''' failure is logged and returned as Error_; inside one it is logged and a new, message-less
    ''' Exception is thrown, so the caller's own Catch and rollback run. DataObj is left as it is.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteIncome
        Dim Result As EnumDeleteIncome = EnumDeleteIncome.Error_
        Dim cn As SqlClient.SqlConnection = Nothing

        ' True exactly when DBTrans was supplied, that is, when the connection belongs to the
        ' caller.
        Dim HasNoTrans As Boolean = False
        If IsNothing(DBTrans) Then

            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            HasNoTrans = True
        End If

        Using cmd As New SqlClient.SqlCommand("DELETE FROM Income WHERE Serial=@Serial", cn)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If HasNoTrans = False Then
                    cn.Open()
                Else
                    cmd.Transaction = DBTrans
                End If
                cmd.ExecuteNonQuery()
                If HasNoTrans = False Then
                    cn.Close()
                End If
                Result = EnumDeleteIncome.Success

            Catch ex As Exception
                LogError(ex, " ::Income.DeleteItem")
                If HasNoTrans Then
                    Throw New Exception()
                Else
                    Result = EnumDeleteIncome.Error_
                End If
            Finally
                If HasNoTrans = False Then
                    cn.Dispose()
                End If
            End Try
        End Using

        Return Result
    End Function

    ''' <summary>
    ''' Deletes every listed serial as one unit. Without a caller transaction it opens a connection,
    ''' starts its own transaction, deletes each serial through DeleteItem and commits; any failure
    ''' rolls all of them back and returns False. With a caller transaction it only runs the deletes
    ''' and throws on failure. An empty list still opens, commits and returns True. Example: {3, 5,
    ''' 9} where deleting 5 fails rolls back the deletion of 3 too and never tries 9.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim Serial As Integer
        Dim HasNoTrans As Boolean = False
        If IsNothing(DBTrans) Then

            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            HasNoTrans = True
        End If
        Try
            If HasNoTrans = False Then
                cn.Open()
                ' DBTrans is ByRef, so a caller that passed a variable holding Nothing holds this
                ' transaction during the call; it is set back to Nothing once committed or rolled
                ' back. It also makes every DeleteItem call below run in the transaction.
                DBTrans = cn.BeginTransaction()

            End If

            For Each Serial In Serials
                ' DBTrans is always set by now, so DeleteItem throws on failure rather than
                ' returning Error_; this comparison turns any non-Success result into an exception
                ' as well.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteIncome.Success Then
                    Throw New Exception
                End If
            Next

            If HasNoTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If

            Result = True
        Catch ex As Exception
            LogError(ex, " ::Income.DeleteSomeItems")
            Result = False
            If HasNoTrans Then
                Throw New Exception()
            Else
                ' DBTrans is still Nothing when Open or BeginTransaction failed, so a rollback
                ' happens only for a transaction that was started.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                cn.Dispose()
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Collects the serials that match Filters with a Serial-only GetDataTable query and deletes
    ''' them through the list overload, passing DBTrans to both. If the query fails outside a
    ''' transaction, GetDataTable returns a DataSet without tables and this returns False; if
    ''' nothing matches, the empty list is deleted and the result is True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim ColList As New List(Of EnumColumns)

        ColList.Add(EnumColumns.Serial)

        Dim SerialList As New List(Of Integer)
        Dim Ds As DataSet = GetDataTable(ColList, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each SerialRow As DataRow In Ds.Tables(0).Rows
            ' Only Serial was selected and no paging was asked for, so each row holds just that
            ' value, converted implicitly to Integer.
            SerialList.Add(SerialRow.Item(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(SerialList, DBTrans) Then
            Result = True
        End If
        Return Result
    End Function

    ''' <summary>
    ''' Returns the matched rows of Income in a DataSet whose tables are renamed d0, d1. Without
    ''' paging the query is select [top N] cols From [Income] where Serial&lt;&gt;0, then filters,
    ''' group by and order by, giving one table. With an enabled RowNumber it wraps that select in a
    ''' CTE named tbl with a ROW_NUMBER column and runs two statements: the page goes to d0 and the
    ''' total count to d1. Outside a transaction errors are logged and not thrown; inside one they
    ''' are rethrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim SubQuery As New System.Text.StringBuilder()
        Dim Params As New List(Of SqlClient.SqlParameter)
        Dim WithRowNumberQuery As Boolean = False

        ' Paging is used only when RowNumber is given and enabled; otherwise ResultsCount alone
        ' limits the plain select.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                WithRowNumberQuery = True
            End If
        End If


        With SubQuery
            If WithRowNumberQuery Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            For Each Col As EnumColumns In Cols
                ' Every column gets a trailing comma: in the paged shape it separates the last
                ' column from Row_number, and in the plain shape it is removed again right after.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If WithRowNumberQuery Then
                .Append("Row_number() over ( order by ")
                Dim HasSort As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text such as " order by [Amount] desc,[Serial]";
                        ' cutting off the leading " order by " leaves just the list for the over
                        ' clause. RandomResults adds ,newid() here only when sort columns exist;
                        ' with none, numbering falls back to serial and no random order is
                        ' applied.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        HasSort = False
                    End If
                Else
                    HasSort = False
                End If
                ' ROW_NUMBER requires an ORDER BY, so without sort columns the rows are numbered by
                ' serial, found by its name in EnumColumns, unless a group by leaves serial out.
                If Not HasSort Then
                    Dim Cols1 As String() = [Enum].GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To Cols1.Length - 1
                        If Cols1(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasSort = True
                            Exit For
                        End If
                    Next
                    ' Reached when a group by leaves Serial out; Cols must then hold at least one
                    ' column, or Cols(0) throws.
                    If HasSort = False Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' This alias is what the outer page query filters and orders on.
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 is always present, so rows with Serial 0 are never returned, and each
            ' filter appended next needs its own connector, And_ or OR_, to join onto this
            ' condition.
            .Append(" From [Income] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")


            .Append(Getfilters(Filters, Params))

            ' With a group by, SQL Server requires every selected column to be grouped or
            ' aggregated, so Cols must fit GroupBy.
            If Not IsNothing(GroupBy) Then

                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each col As EnumColumns In GroupBy
                        .Append(GetColumnName(col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If

            End If
            If Not WithRowNumberQuery Then

                ' GetSortQuery gives an empty string when there are no sort columns and no random
                ' order, leaving the rows in no set order.
                .Append(GetSortQuery(SortColumns, RandomResults))

            Else
                .Append(")select ")
                ' Snapshot of the CTE up to ")select ", reused below so the count statement sees
                ' the same filters and grouping as the page.
                Dim temp As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' This branch is reached only when Enable is True, so the range always applies.
                ' Example: FromValue 11 and ToValue 20 return the rows numbered 11 through 20.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The second statement redefines tbl and counts all its rows, ignoring the page
                ' range and top, so d1 holds the total. Both statements share the one parameter
                ' list.
                .Append(";").Append(temp).Append(" count(*) as RowsCount from tbl")
            End If


        End With
        Dim Ds As New DataSet("D")
        Dim Cn As SqlClient.SqlConnection = Nothing
        If IsNothing(DBTrans) Then

            Cn = New SqlClient.SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Using cmd As New SqlClient.SqlCommand(SubQuery.ToString, Cn)
            SubQuery = Nothing
            ' The parameters built by Getfilters move onto the command; a SqlParameter can belong
            ' to only one command's collection, and Params is local, so each call builds fresh
            ' ones.
            If Params.Count > 0 Then
                For Each p As SqlClient.SqlParameter In Params
                    cmd.Parameters.Add(p)
                Next
                Params.Clear()
            End If
            Params = Nothing


            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using ada As New SqlClient.SqlDataAdapter(cmd)
                Try
                    ' Fill opens and closes the connection itself when it is closed, and leaves a
                    ' caller's open connection open.
                    ada.Fill(Ds)
                    For I As Integer = 0 To Ds.Tables.Count - 1
                        Ds.Tables(I).TableName = String.Concat("d", I)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Income.GetDataTable")
                    ' Outside a transaction the error is only logged and the DataSet holds
                    ' whatever Fill added before the error, often no tables, which callers check
                    ' with Tables.Count; inside one a new exception carrying ex.ToString is
                    ' thrown.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return Ds
    End Function
    ''' <summary>
    ''' Writes a DataTable's changes to Income: Added rows are inserted with the listed columns and
    ''' get their new Serial written back, Modified rows update the listed columns where
    ''' PrimaryColumn matches, and Deleted rows go through DeleteItem by their original Serial.
    ''' Without a caller transaction all rows go in one transaction that commits or rolls back as a
    ''' whole, returning True or False; with one, a failure throws. AcceptChanges is not called, so
    ''' after success the rows keep their Added, Modified or Deleted states.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim NoNewEditing As Boolean
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim InsertQuery As New System.Text.StringBuilder("Insert Into Income (")
        Dim UpdateQuery_ As New System.Text.StringBuilder("Update Income set ")
        Dim ValuesName As New System.Text.StringBuilder()
        ' Both statements are built once for all rows. Example: Columns {Amount, Coin} with
        ' PrimaryColumn Serial give "Insert Into Income ([Amount],[Coin]) values (@Amount,@Coin);
        ' set @newcode=@@identity" and "Update Income set Amount=@Amount,Coin=@Coin where
        ' Serial=@Serial".
        For Each Col As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If ValuesName.Length <> 0 Then ValuesName.Append(",")
            ValuesName.Append("@").Append(GetColumnName(Col))
            UpdateQuery_.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        InsertQuery.Append(") values (").Append(ValuesName.ToString).Append("); set @newcode=@@identity")
        ValuesName = Nothing
        UpdateQuery_.Remove(UpdateQuery_.Length - 1, 1)
        UpdateQuery_.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim Result As Boolean = False
        NoNewEditing = False
        If IsNothing(DBTrans) Then

            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            NoNewEditing = True
        End If

        Using cmd As New SqlClient.SqlCommand("", cn)
            Try
                If NoNewEditing = False Then
                    cn.Open()
                    ' As in DeleteSomeItems, the ByRef DBTrans holds this transaction during the
                    ' call and is set back to Nothing once it is finished.
                    DBTrans = cn.BeginTransaction()
                End If
                ' Set in both modes, since a command on a connection with a pending transaction
                ' must be enlisted in it.
                cmd.Transaction = DBTrans


                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                cmd.CommandText = InsertQuery.ToString
                            Else
                                cmd.CommandText = UpdateQuery_.ToString
                            End If

                            With cmd.Parameters
                                ' One command serves every row, so the previous row's parameters
                                ' are cleared first.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Values are read by column name, so the DataTable needs a
                                    ' column for each listed column and, for updates, for
                                    ' PrimaryColumn.
                                    .AddWithValue("@" & GetColumnName(Col), Row.Item(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            ' The new identity goes into the row's Serial column, which the
                            ' DataTable must have whenever it holds Added rows.
                            If Row.RowState = DataRowState.Added Then Row.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's current values can't be read, so the Original
                            ' version supplies the serial. DBTrans is set here, so a failed delete
                            ' throws into the Catch; the returned status is not used.
                            Me.DeleteItem(Row.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If NoNewEditing = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    cn.Close()
                End If
                Result = True

            Catch ex As Exception
                LogError(ex, " ::Income.UpdateDataTable")
                Result = False
                ' Inside a caller's transaction the error is logged and a message-less exception
                ' is thrown, leaving the rollback to the caller.
                If NoNewEditing Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    cn.Dispose()

                End If
            End Try
        End Using

        Return Result
    End Function

    ''' <summary>
    ''' Runs GetDataTable without random order and copies the first table's rows into IncomeInfo
    ''' objects, filling only the fields of the requested columns; the rest keep their defaults. Any
    ''' error, including a failed query whose DataSet has no tables so Tables(0) throws, is logged
    ''' and returns Nothing rather than an empty list. With paging, the RowNumber column and the
    ''' count table are not carried over.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of IncomeInfo)
        Dim Result As New List(Of IncomeInfo)
        Try
            For Each dr As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ObjX As New IncomeInfo()

                For Each Col As EnumColumns In Cols
                    ' Columns outside these cases, such as NoColumnName, are skipped, and a NULL
                    ' keeps the field's default as in LoadItem.
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Serial = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Movedate
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Movedate = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Itype
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Itype = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Movetext
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Movetext = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Safemove
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Safemove = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Guard
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Guard = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Bankmove
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Bankmove = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Amount
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Amount = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Coin
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Coin = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Coinrate = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Cc
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Cc = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Activity
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Activity = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Servernow = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Adjustment
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Adjustment = dr.Item(GetColumnName(Col))
                        Case EnumColumns.Document
                            If Not IsDBNull(dr.Item(GetColumnName(Col))) Then ObjX.Document = dr.Item(GetColumnName(Col))
                    End Select
                Next
                Result.Add(ObjX)
            Next
        Catch ex As Exception
            LogError(ex, " :: Income.GetListDataObj")
            Result = Nothing
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' Builds an IncomeInfo from the given values without touching the database or the DataObj
    ''' cache.
    ''' </summary>
    Public Function GetObject( _
    ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Itype As Integer, ByVal Movetext As String, ByVal Safemove As Integer, ByVal Guard As Integer, ByVal Bankmove As Integer, ByVal Amount As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Cc As Integer, ByVal Activity As Integer, ByVal Servernow As DateTime, ByVal Adjustment As Integer, ByVal Document As Integer) As IncomeInfo
        Dim ObjX As New IncomeInfo()
        With ObjX
            .Serial = Serial
            .Movedate = Movedate
            .Itype = Itype
            .Movetext = Movetext
            .Safemove = Safemove
            .Guard = Guard
            .Bankmove = Bankmove
            .Amount = Amount
            .Coin = Coin
            .Coinrate = Coinrate
            .Cc = Cc
            .Activity = Activity
            .Servernow = Servernow
            .Adjustment = Adjustment
            .Document = Document
        End With
        Return ObjX
    End Function

    ''' <summary>
    ''' As the Default property, dao(serial) reads or writes Movedate. The getter returns the cached
    ''' DataObj when it holds this Serial. Otherwise it loads Serial, which also caches that
    ''' record. The setter writes one column when UpdateDB is
    ''' True, then updates the cache when UpdateInternalObj is True. The other column properties
    ''' below follow the same rules.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Movedate
            Else
                ' A failed load returns Nothing, which also empties the cache; the result passes
                ' through CheckLoaded before Movedate is read.
                Return (CheckLoaded(LoadItem(Serial), Serial).Movedate)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movedate)
                ' Serial is an Integer, so it goes into the text as digits; only the new value
                ' travels as a parameter.
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown without logging.
                        ' Outside one it is logged and rethrown, so the cache below is not updated.
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Movedate")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            ' Runs whether or not UpdateDB was True. Example: dao.Movedate(42, False) = 5 changes
            ' only the cached record, and only if it holds serial 42; with any other serial
            ' cached, nothing changes at all.
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Movedate = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same get and set rules as Movedate. Reading several columns of one serial loads it once: the
    ''' first getter caches the row and the next ones read the cache, until a LoadItem for another
    ''' serial replaces it.
    ''' </summary>
    Public Property Itype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Itype
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Itype)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Itype)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Itype")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Itype = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A NULL Movetext in the row reads back as "", the IncomeInfo default, not Nothing.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Movetext
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Movetext)
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movetext)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Movetext")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Movetext = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Setting with UpdateDB True and UpdateInternalObj False writes the database but leaves a
    ''' cached copy of this serial holding the old value until the next LoadItem.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Safemove
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Safemove)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Safemove)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Safemove")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Safemove = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Unlike the methods above, the setters take DBTrans ByVal, so they never start a transaction
    ''' or change the caller's variable, and the caller's connection must already be open.
    ''' </summary>
    Public Property Guard(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Guard
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Guard)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Guard)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Guard")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Guard = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' A setter for a serial that isn't cached writes only the database; it never loads the record.
    ''' </summary>
    Public Property Bankmove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Bankmove
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Bankmove)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Bankmove)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Bankmove")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Bankmove = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' AddWithValue infers the parameter type from the value, so Amount goes out as a decimal
    ''' parameter.
    ''' </summary>
    Public Property Amount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Amount
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Amount)
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Amount)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Amount")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Amount = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' An UPDATE for a serial with no row affects nothing and raises no error, so the setter
    ''' returns normally.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Coin
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Coin)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coin)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Coin")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Coin = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Coinrate is Decimal both in IncomeInfo and in the parameter that AddWithValue builds from
    ''' the value.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Coinrate
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Coinrate)
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coinrate)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Coinrate")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Coinrate = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The cache check compares only Serial, so after Dispose, when DataObj is Nothing, every
    ''' getter goes to the database.
    ''' </summary>
    Public Property Cc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Cc
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Cc)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Cc)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Cc")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Cc = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The text passed to LogError names the property, so the log shows which column's write
    ''' failed.
    ''' </summary>
    Public Property Activity(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Activity
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Activity)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Activity)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Activity")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Activity = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The only member that writes Servernow: SaveData never includes it, and UpdateDataTable
    ''' writes it only when it is in the Columns list. AddWithValue sends the DateTime as a
    ''' date-time parameter.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Servernow
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Servernow)
            End If
        End Get
        Set(ByVal Value As DateTime)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Servernow")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Servernow = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' The error branches rethrow as in every setter: inside a transaction as a new exception
    ''' wrapping the original, outside it the original itself after logging.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Adjustment
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Adjustment)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Adjustment)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()
                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Adjustment")
                            Throw
                        End If
                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Adjustment = Value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Last of the per-column properties; a new column needs its own copy of this pattern, a case
    ''' in GetColumnName, a field in IncomeInfo and reads in LoadItem and GetListDataObj.
    ''' </summary>
    Public Property Document(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Document
            Else
                Return (CheckLoaded(LoadItem(Serial), Serial).Document)
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim Q As New System.Text.StringBuilder("Update Income set ")
                Dim ColName As String = GetColumnName(EnumColumns.Document)
                Q.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim HasNoTrans As Boolean = False
                If IsNothing(DBTrans) Then

                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    HasNoTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(Q.ToString, cn)
                    Q = Nothing
                    With cmd.Parameters
                        .AddWithValue("@" & ColName, Value)
                    End With
                    Try
                        If HasNoTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()

                        End If
                        cmd.ExecuteNonQuery()
                        If HasNoTrans = False Then cn.Close()

                    Catch ex As Exception
                        If HasNoTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Income.Document")
                            Throw


                        End If

                    Finally
                        If HasNoTrans = False Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                    Me.DataObj.Document = Value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maps each column to its name in the Income table, which also forms the @-parameter names and
    ''' the DataTable column names used above, so a rename here must match the literal names in
    ''' SaveData's queries and DeleteItem's WHERE. NoColumnName gives "", which Getfilters never
    ''' emits; a value outside the enum falls to Col.ToString, for example CType(99, EnumColumns)
    ''' gives "99".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String

        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Itype
                Return "Itype"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Safemove
                Return "Safemove"
            Case EnumColumns.Guard
                Return "Guard"
            Case EnumColumns.Bankmove
                Return "Bankmove"
            Case EnumColumns.Amount
                Return "Amount"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.Cc
                Return "Cc"
            Case EnumColumns.Activity
                Return "Activity"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Adjustment
                Return "Adjustment"
            Case EnumColumns.Document
                Return "Document"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds an order by clause with a leading space and bracketed names. Examples: {Amount desc,
    ''' Serial} with RandomResults gives " order by [Amount] desc,[Serial],newid()"; no columns with
    ''' RandomResults gives " order by newid() "; no columns and no random order gives "", so the
    ''' result can always be appended.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Result As New System.Text.StringBuilder
        With Result
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each ItemX As SortColumn In SortCols
                        .Append("[").Append(GetColumnName(ItemX.Column)).Append("]").Append(IIf(ItemX.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                If Result.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Result.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim Result As New System.Text.StringBuilder

        If Not IsNothing(Filters) Then
            With Result
                Dim IncludePart As Boolean = True
                For Each Item As Criteria In Filters
                    IncludePart = True
                    ' A RangeValues criterion whose range is disabled is left out whole, connector
                    ' and brackets included, so a bracket carried by a disabled range disappears
                    ' with it. A Nothing KeyValue keeps it included.
                    If Item.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Item.KeyValue) Then
                            IncludePart = CType(Item.KeyValue, RangeInfo).Enable
                        End If

                    End If

                    If IncludePart Then
                        Select Case Item.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Item.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Item.Operation
                            ' Contains is written as a function call: the GetOperation text, then
                            ' the column and value in brackets separated by a comma.
                            Case EnumOperation.Contains
                                .Append(GetOperation(Item.Operation)).Append("(")
                        End Select
                        ' NoColumnName writes no column, so such a criterion can carry only an
                        ' operation and value, or just a bracket.
                        Select Case Item.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Item.ColName))
                        End Select
                        Select Case Item.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Item.Operation))
                        End Select
                        Select Case Item.DataType
                            Case EnumDataType.Txt
                                Select Case Item.Operation
                                    Case EnumOperation.Contains
                                        ' Txt values are named by AddFilterParameter and numbered by
                                        ' their place in PList, so several Txt criteria per column
                                        ' fit into one query. A Nothing KeyValue raises here.
                                        .Append(AddFilterParameter(GetSearchQuery(Item.KeyValue.ToString, Item.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Item.KeyValue.ToString, PList))
                                End Select
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CType(Item.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' CInt writes the number straight into the text, so it needs no
                                ' parameter.
                                .Append(CInt(Item.KeyValue))
                            Case EnumDataType.RangeValues
                                If IncludePart Then
                                    With CType(Item.KeyValue, RangeInfo)
                                        ' Example: with two parameters already in PList this
                                        ' appends "@Filter2 And @Filter3", the two bounds for a
                                        ' between-style operation.
                                        Result.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If

                            Case EnumDataType.No_DATA
                            Case Else

                                ' A Criteria made with the empty constructor holds a plain New
                                ' Object here, not Nothing, so it reaches this branch as a value.
                                .Append(AddFilterParameter(Item.KeyValue, PList))
                        End Select
                        Select Case Item.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Item.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If

        Return Result.ToString
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim Name As String = "@Filter" & PList.Count
        PList.Add(New SqlClient.SqlParameter(Name, Value))
        Return Name
    End Function
    ''' <summary>
    ''' Turns free text into a search condition for a Contains filter: words outside quotes are
    ''' joined with And or Or per ContainsType, and words inside a quoted phrase are joined with
    ''' near. Example: cash "bank fee" report with And_ splits into cash, "bank, fee", report and
    ''' yields cash And "bank near fee" And report. With Empty_ nothing goes between unquoted words,
    ''' so they run together.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim lst() As String
        Dim I As Integer = 0
        Dim YesSeconedPart As Boolean = False
        Dim Result As New Text.StringBuilder()

        Dim SplitString As String = Str
        ' Only the space character splits words; tabs and other whitespace stay inside a word.
        Dim SplitArr As Char() = New Char(0) {}
        SplitArr(0) = " "
        ' Splitting on single spaces drops the empty word each repeated space would give.
        lst = SplitString.Split(SplitArr, StringSplitOptions.RemoveEmptyEntries)

        With Result
            While I < lst.Length
                If I <> 0 Then
                    If YesSeconedPart Then
                        ' No near goes next to a word that is a lone quote mark, and no other
                        ' separator either. Example: the words ", bank, " yield "bank" with the
                        ' quotes attached.
                        If lst(I - 1) <> """" And lst(I) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            Case Else

                        End Select
                    End If
                End If
                ' A word toggles quoted mode when it holds an odd number of quotes. So a fully
                ' quoted word such as "cash" followed by bank yields "cash" And bank.
                If (lst(I).Length - lst(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If YesSeconedPart Then
                        YesSeconedPart = False
                    Else
                        YesSeconedPart = True
                    End If
                End If
                Result.Append(lst(I))
                I += 1
            End While
        End With

        Return Result.ToString
    End Function
    ''' <summary>
    ''' Removes common English words, single letters and single digits, each as a whole word matched
    ''' case-insensitively, then collapses runs of whitespace and trims. Example: "the cash at bank"
    ''' becomes "cash bank": each match takes up to one whitespace on each side and becomes one
    ''' space, leaving " cash bank" before the trim.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' The pattern is split over two lines; the backslash ending this string and the b starting
        ' the next one together form \b.
        Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\" & _
"b\s?"
        Dim cleanstring As String
        cleanstring = System.Text.RegularExpressions.Regex.Replace(s, noisewords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        cleanstring = System.Text.RegularExpressions.Regex.Replace(cleanstring, "\s+", " ")
        Return cleanstring.Trim
    End Function
    ''' <summary>
    ''' Clears the cached record on the first call only; disposing is not consulted, and later calls
    ''' just leave disposedValue True.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Private disposedValue As Boolean = False
    ''' <summary>
    ''' SuppressFinalize follows the standard dispose pattern, telling the runtime not to run a
    ''' finalizer for this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
    ''' <summary>
    ''' Plain record with one field per column, read and written directly by LoadItem,
    ''' GetListDataObj, GetObject and the property cache. Movetext starts as "" so a missing or NULL
    ''' text never reads as Nothing.
    ''' </summary>
    Public Class IncomeInfo
        Public Serial As Integer
        Public Movedate As Integer
        Public Itype As Integer
        Public Movetext As String = ""
        Public Safemove As Integer
        Public Guard As Integer
        Public Bankmove As Integer
        Public Amount As Decimal
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Cc As Integer
        Public Activity As Integer
        Public Servernow As DateTime
        Public Adjustment As Integer
        Public Document As Integer
    End Class

    ''' <summary>
    ''' One filter condition for Getfilters. KeyValue's expected type follows DataType: a RangeInfo
    ''' for RangeValues, a List(Of Integer) for ListOfInteger, a number for Int, text for Txt.
    ''' ContainsType is read only for Txt values under the Contains operation, where it picks And or
    ''' Or between words.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New [Object]
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The defaults join with And_, add no brackets and join search words with And_.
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
    ''' One order by entry; GetSortQuery brackets the column name and adds desc when IsDesc is True.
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
    ''' One value per Income column plus NoColumnName. GetDataTable looks up the name Serial here
    ''' through Enum.GetNames, so renaming that member makes paged numbering fall back to the first
    ''' requested column.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Itype
        Movetext
        Safemove
        Guard
        Bankmove
        Amount
        Coin
        Coinrate
        Cc
        Activity
        Servernow
        Adjustment
        Document
        NoColumnName
    End Enum
    ''' <summary>
    ''' Error_ is the first member and so the default value, which DeleteItem starts from.
    ''' </summary>
    Public Enum EnumDeleteIncome
        Error_
        Success
    End Enum

End Class
