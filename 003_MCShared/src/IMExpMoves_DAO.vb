' Reads and writes rows of the IMExpMoves table through SqlClient. LoadItem, GetListDataObj and
' the per-column properties fill IMExpMoveInfo records, while SaveData, UpdateData,
' UpdateDataTable and the delete methods change rows. Every statement gets its column names from
' GetColumnName. Getfilters, GetSortQuery and GetDataTable turn Criteria, SortColumn and paging
' settings into SQL text plus parameters. Each write either opens its own connection or joins the
' open connection of a passed SqlTransaction, and in the second case leaves commit, rollback and
' closing to the caller. One record is cached in DataObj: LoadItem fills it, property getters
' answer from it when its Serial matches, and setters patch it after writing.
Imports System.Text
Imports System.Data.SqlClient
Imports SoftexEngine

''' <summary>
''' IDisposable here only clears the cached record. No connection is held between calls, because
''' each method either creates and disposes its own connection or borrows the one belonging to a
''' transaction.
''' </summary>
Public Class IMExpMoves_DAO
    Inherits SoftexDAO
    Implements IDisposable



#Region "Declarations"

    ''' <summary>
    ''' Result of DeleteItem. Error_ is zero, so it is also the value before any assignment. It is
    ''' returned only when DeleteItem runs on its own connection, because inside a transaction a
    ''' failure is thrown instead.
    ''' </summary>
    Public Enum EnumDeleteIMExpMove
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Categories that GetIMExpMovesCategories_DataTable lists and GetImExpMoveCategoryName names,
    ''' numbered 0 to 4 in declaration order. Show_All_NoFilter is not listed in that table and has
    ''' no name case, so asking for its name gives the "No Translation Found" text.
    ''' </summary>
    Public Enum EnumIMExpMoves_Category
        LC_Expenses
        SalesTaxes
        IncomeTaxes
        Customs
        Show_All_NoFilter
    End Enum

    ''' <summary>
    ''' One IMExpMoves row in memory, with one field per EnumColumns member except NoColumnName. A
    ''' field that was not read, or whose column was NULL, keeps its type's default: 0 for numbers,
    ''' an empty Movetext and the default Date for Servernow.
    ''' </summary>
    Public Class IMExpMoveInfo
        Public Serial As Integer
        Public Movedate As Integer
        Public Lc As Integer
        ''' <summary>
        ''' Starts empty rather than Nothing, so a record whose Movetext was NULL or not selected
        ''' still holds a string.
        ''' </summary>
        Public Movetext As String = ""
        Public Amount As Decimal
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Scode As Integer
        ''' <summary>
        ''' SaveData neither takes nor writes this field. In this class the value changes only
        ''' through the Servernow property, UpdateData or UpdateDataTable.
        ''' </summary>
        Public Servernow As Date
        Public Imetype As Integer
        Public Safemove As Integer
        Public Bankmove As Integer
        Public Guard As Integer
        Public Adjustment As Integer
        Public IMExpClassType As Integer
        Public AdjMoveID As Integer
        Public Document As Integer
    End Class

    ''' <summary>
    ''' Single-record cache keyed by its own Serial. LoadItem replaces it by default, even with
    ''' Nothing after a failure or with an empty record for a missing row. Getters return from it on
    ''' a Serial match, setters patch it only on a match, and Dispose clears it.
    ''' </summary>
    Private DataObj As IMExpMoveInfo = Nothing
    ''' <summary>
    ''' Set by Dispose(Boolean) so that a repeated Dispose skips the release step.
    ''' </summary>
    Private disposedValue As Boolean = False

    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#End Region


    ''' <summary>
    ''' Numbered column identifiers that GetColumnName turns into SQL names. NoColumnName maps to an
    ''' empty name, and Getfilters then writes no column for that criterion. GetDataTable's paging
    ''' fallback looks up the Serial member by name.
    ''' </summary>
    Public Enum EnumColumns
        Serial = 0
        Movedate = 1
        Lc = 2
        Movetext = 3
        Amount = 4
        Coin = 5
        Coinrate = 6
        Scode = 7
        Servernow = 8
        Imetype = 9
        Safemove = 10
        Bankmove = 11
        Guard = 12
        Adjustment = 13
        IMExpClassType = 14
        AdjMoveID = 15
        Document = 16
        NoColumnName
    End Enum


#Region "Operations"

    ''' <summary>
    ''' Reads the row with this Serial through a parameterised query and copies each non-NULL column
    ''' into a new IMExpMoveInfo. If no row matches, the result has every field at its default,
    ''' including Serial 0. Any exception is logged and the result is Nothing. When
    ''' UpdateInternalObj is True, the result replaces DataObj whichever of these cases occurred.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As IMExpMoveInfo
        Dim Obj As New IMExpMoveInfo
        Using Con As New SqlConnection(ConStr)
            ' Columns are read by name below, so the column order that select * returns does not
            ' matter.
            Using Cmd As New SqlCommand("select * from [IMExpMoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                Cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    ' Only the first row is read, so any further rows with the same Serial are
                    ' ignored.
                    Dim Reader As SqlDataReader = Cmd.ExecuteReader
                    If Reader.Read Then
                        ' Serial comes from the argument, not the row, and is set only when a row
                        ' was found. An unmatched Serial therefore leaves the record with Serial
                        ' 0.
                        Obj.Serial = Serial
                        ' Each column is tested for DBNull before conversion because CInt, CDec,
                        ' CStr and CDate throw on DBNull. A NULL column keeps the field's default.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Movedate))) Then Obj.Movedate = CInt(Reader(GetColumnName(EnumColumns.Movedate)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Lc))) Then Obj.Lc = CInt(Reader(GetColumnName(EnumColumns.Lc)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Movetext))) Then Obj.Movetext = CStr(Reader(GetColumnName(EnumColumns.Movetext)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Amount))) Then Obj.Amount = CDec(Reader(GetColumnName(EnumColumns.Amount)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Coin))) Then Obj.Coin = CInt(Reader(GetColumnName(EnumColumns.Coin)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Coinrate))) Then Obj.Coinrate = CDec(Reader(GetColumnName(EnumColumns.Coinrate)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then Obj.Scode = CInt(Reader(GetColumnName(EnumColumns.Scode)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then Obj.Servernow = CDate(Reader(GetColumnName(EnumColumns.Servernow)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Imetype))) Then Obj.Imetype = CInt(Reader(GetColumnName(EnumColumns.Imetype)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Safemove))) Then Obj.Safemove = CInt(Reader(GetColumnName(EnumColumns.Safemove)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Bankmove))) Then Obj.Bankmove = CInt(Reader(GetColumnName(EnumColumns.Bankmove)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Guard))) Then Obj.Guard = CInt(Reader(GetColumnName(EnumColumns.Guard)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Adjustment))) Then Obj.Adjustment = CInt(Reader(GetColumnName(EnumColumns.Adjustment)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.IMExpClassType))) Then Obj.IMExpClassType = CInt(Reader(GetColumnName(EnumColumns.IMExpClassType)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.AdjMoveID))) Then Obj.AdjMoveID = CInt(Reader(GetColumnName(EnumColumns.AdjMoveID)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Document))) Then Obj.Document = CInt(Reader(GetColumnName(EnumColumns.Document)))
                    End If
                    ' If an exception skips these lines, the Using blocks still dispose the
                    ' command and the connection.
                    Reader.Close()
                    Reader = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: IMExpMoves.LoadItem")
                    ' Nothing marks a failed read, as distinct from the all-default record
                    ' returned for a missing row.
                    Obj = Nothing
                End Try
            End Using
        End Using
        ' This runs after the Using blocks, so the cache is replaced on failure too. Passing False
        ' lets a caller look up another row without evicting the cached one.
        If UpdateInternalObj Then
            DataObj = Obj
        End If
        Return Obj
    End Function

    ''' <summary>
    ''' Inserts a row when Serial is 0 and otherwise updates the row with that Serial. Every column
    ''' except Servernow is bound as a parameter. On success the SaveResult carries the new or
    ''' existing Serial. On a failure it carries Serial 0, with SavedBefore for SQL Server error
    ''' 2601 and Error_ for anything else. Failures are reported through the result, not thrown,
    ''' even inside a caller's transaction, so the caller must check the result before committing.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Lc As Integer, ByVal Movetext As String, ByVal Amount As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Scode As Integer, ByVal Imetype As Integer, ByVal Safemove As Integer, ByVal Bankmove As Integer, ByVal Guard As Integer, ByVal Adjustment As Integer, ByVal IMExpClassType As Integer, ByVal AdjMoveID As Integer, ByVal Document As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Con As SqlConnection
        Dim SaveRes As New SaveResult
        Con = Nothing
        Dim SQLStr As StringBuilder
        Dim InTrans As Boolean = False
        ' With a transaction the command runs on that transaction's connection, which must already
        ' be open. Without one, a new connection is opened and disposed in this method.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InTrans = True
        End If
        SQLStr = New StringBuilder
        If Serial = 0 Then
            ' "set @newcode=@@identity" copies the identity generated by the insert into the
            ' output parameter, which is read after execution.
            SQLStr.Append("Insert Into IMExpMoves ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Lc)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Amount)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Imetype)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Bankmove)).Append("],[").Append(GetColumnName(EnumColumns.Guard)).Append("],[").Append(GetColumnName(EnumColumns.Adjustment)).Append("],[").Append(GetColumnName(EnumColumns.IMExpClassType)).Append("],[").Append(GetColumnName(EnumColumns.AdjMoveID)).Append("],[").Append(GetColumnName(EnumColumns.Document)).Append("]) Values (@Movedate,@Lc,@Movetext,@Amount,@Coin,@Coinrate,@Scode,@Imetype,@Safemove,@Bankmove,@Guard,@Adjustment,@IMExpClassType,@AdjMoveID,@Document) set @newcode=@@identity")
        Else
            ' The update assigns every column that SaveData takes. A caller who wants to change
            ' one field must still pass the current values of all the others, or they are
            ' overwritten.
            SQLStr.Append("UPDATE IMExpMoves SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Lc)).Append("]= @Lc,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Amount)).Append("]= @Amount,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Imetype)).Append("]= @Imetype,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Bankmove)).Append("]= @Bankmove,[").Append(GetColumnName(EnumColumns.Guard)).Append("]= @Guard,[").Append(GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment,[").Append(GetColumnName(EnumColumns.IMExpClassType)).Append("]= @IMExpClassType,[").Append(GetColumnName(EnumColumns.AdjMoveID)).Append("]= @AdjMoveID,[").Append(GetColumnName(EnumColumns.Document)).Append("]= @Document where Serial=@Serial")
        End If
        Using Cmd As New SqlCommand(SQLStr.ToString, Con)
            SQLStr = Nothing
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                ' The same parameter set serves both statements. The insert never refers to
                ' @Serial, and the update never assigns @newcode.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Lc), Lc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount), Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Imetype), Imetype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bankmove), Bankmove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Guard), Guard)
                .AddWithValue("@" & GetColumnName(EnumColumns.Adjustment), Adjustment)
                .AddWithValue("@" & GetColumnName(EnumColumns.IMExpClassType), IMExpClassType)
                .AddWithValue("@" & GetColumnName(EnumColumns.AdjMoveID), AdjMoveID)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                ' Output parameter for the new identity. It is read only when Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If InTrans Then
                Cmd.Transaction = DBTrans
            End If
            Try
                ' Only a connection that this method created is opened and closed here. A
                ' transaction's connection stays open for the caller.
                If Not InTrans Then Con.Open()
                Cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Example: saving with Serial 0 inserts a row. If the table assigns identity
                    ' 57, @newcode returns 57 and the result carries 57 instead of 0.
                    Serial = CInt(Cmd.Parameters("@newcode").Value)
                End If
                If Not InTrans Then Con.Close()
                ' The affected row count is not checked, so an update whose Serial matches no row
                ' still reports Success with that Serial.
                SaveRes.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::IMExpMoves.SaveData")
                ' Error 2601 is SQL Server's duplicate key error for a unique index. It becomes
                ' SavedBefore, so callers can tell a repeated save apart from other failures.
                If ex.Number = 2601 Then
                    SaveRes.Finish(0, Result.SavedBefore, "")
                Else
                    SaveRes.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::IMExpMoves.SaveData")
                SaveRes.Finish(0, Result.Error_, "")
            Finally
                ' Runs in every outcome and disposes only a connection that this method created.
                If Not InTrans Then Con.Dispose()
            End Try
        End Using
        Return SaveRes
    End Function

    ''' <summary>
    ''' Deletes the row with this Serial and returns Success even when no row matched, because the
    ''' affected row count is not checked. On its own connection a failure is logged and returned as
    ''' Error_. Inside a transaction the failure is logged and then thrown as a new Exception, so
    ''' the caller's rollback path runs.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteIMExpMove
        Dim Con As SqlConnection
        ' Nothing for an enum is its zero value, Error_, until a branch assigns a result.
        Dim DelResult As EnumDeleteIMExpMove = Nothing
        Con = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InTrans = True
        End If
        Using Cmd As New SqlCommand("DELETE FROM IMExpMoves WHERE Serial=@Serial", Con)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If InTrans Then
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not InTrans Then Con.Close()
                DelResult = EnumDeleteIMExpMove.Success
            Catch ex As Exception
                LogError(ex, " ::IMExpMoves.DeleteItem")
                ' The thrown exception carries no message or inner exception; the details exist
                ' only in the log written just above.
                If InTrans Then Throw New Exception
                DelResult = EnumDeleteIMExpMove.Error_
            Finally
                If Not InTrans Then Con.Dispose()
            End Try
        End Using
        Return DelResult
    End Function

    ''' <summary>
    ''' Deletes every Serial in the list inside one transaction. If no transaction is passed, the
    ''' method starts its own, commits it only when every delete succeeded and otherwise rolls it
    ''' back and returns False. If the caller's transaction is passed, any failure is thrown and the
    ''' caller decides what to do. An empty list commits an empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Con As SqlConnection
        Dim Done As Boolean = False
        Con = Nothing
        Dim InTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InTrans = True
        End If
        Try
            ' Opening the connection and beginning the transaction sit inside the Try, so a
            ' connection failure is logged and returns False instead of escaping.
            If Not InTrans Then
                Con.Open()
                ' DBTrans is ByRef, so during the call the caller's variable holds the transaction
                ' started here. It is set back to Nothing before returning.
                DBTrans = Con.BeginTransaction
            End If
            For Each Serial As Integer In Serials
                ' Passing DBTrans makes each delete join the same transaction. A failed delete
                ' throws, which skips the commit below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteIMExpMove.Success Then
                    Throw New Exception
                End If
            Next
            If Not InTrans Then
                ' The commit is reached only after the whole list has been deleted. With the
                ' caller's transaction nothing is committed here.
                DBTrans.Commit()
                Con.Close()
            End If
            Done = True
        Catch ex As Exception
            LogError(ex, " ::IMExpMoves.DeleteSomeItems")
            Done = False
            ' Inside a caller's transaction the rollback is left to the caller, and the failure is
            ' passed on as a new exception.
            If InTrans Then Throw New Exception
            ' DBTrans can still be Nothing here if Con.Open failed before BeginTransaction ran.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
        Finally
            ' The colon puts two statements on one single-line If, so both run only when this call
            ' created the transaction: the caller's variable goes back to Nothing and the
            ' connection is disposed.
            If Not InTrans Then DBTrans = Nothing : Con.Dispose()
        End Try
        Return Done
    End Function

    ''' <summary>
    ''' Selects the Serials that match Filters through GetDataTable and deletes them through the
    ''' list overload, using the same transaction. With Filters Nothing or empty, every row whose
    ''' Serial is not 0 matches and is deleted. A query failure outside a transaction leaves no
    ''' table and returns False, while inside a transaction GetDataTable throws. When nothing
    ''' matches, the list overload gets an empty list and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Cols As List(Of EnumColumns)
        Dim Done As Boolean = False
        Cols = New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' The positional arguments mean no paging, no top limit, no sort, no random order and no
        ' group by, and the caller's transaction is passed through.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then
            Done = True
        End If
        Return Done
    End Function

    ''' <summary>
    ''' Builds one select over IMExpMoves, runs it, and returns the result tables renamed d0, d1 and
    ''' so on. Without paging the text is select [top n] columns From [IMExpMoves] where
    ''' Serial&lt;&gt;0, then the filters, an optional group by and an order by. With an enabled
    ''' RowNumber the select becomes a CTE named tbl with an added RowNumber column. An outer query
    ''' then returns one page as d0, and a second statement counts the whole CTE as d1.RowsCount.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim Con As SqlConnection
        Dim DS As DataSet
        Dim PList As List(Of SqlParameter)
        Dim SQLStr As New StringBuilder
        PList = New List(Of SqlParameter)
        Dim UseRowNumber As Boolean = False
        ' Paging applies only when a RangeInfo is given and its Enable is True.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            UseRowNumber = True
        End If
        With SQLStr
            If UseRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, ResultsCount above 0 puts top n straight after select. For
                ' example, 20 gives "select  top 20 Amount,...".
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Every column is followed by a comma. In paging mode that comma separates the last
            ' column from Row_number; otherwise the trailing comma is removed below.
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If UseRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim SortFound As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery's text begins with " order by " whenever sort columns
                        ' exist. Cutting that prefix leaves only the key list for the over clause,
                        ' so " order by [Amount] desc" becomes "[Amount] desc". With
                        ' RandomResults, ",newid()" stays at the end of the list.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortFound = False
                    End If
                Else
                    SortFound = False
                End If
                ' With no sort columns the numbering falls back to serial. EnumColumns has a Serial
                ' member, so Cols(0) is reached only when a group by leaves serial out.
                If Not SortFound Then
                    Dim ColNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColNames.Length - 1
                        ' Serial can be the key only without a group by or when the group by
                        ' includes Serial. A grouped query may order only by grouped columns, so
                        ' otherwise the first selected column is used.
                        If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortFound = True
                            Exit For
                        End If
                    Next
                    If Not SortFound Then
                        ' Falls back to the first selected column, so in this case Cols must
                        ' contain at least one column.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The outer query filters and orders by this RowNumber alias.
                .Append(") as 'RowNumber'")
            Else
                ' Removes the trailing comma left by the column loop, since no Row_number follows
                ' it.
                .Remove(.Length - 1, 1)
            End If
            ' "where Serial<>0" is always written, so every filter that Getfilters adds can begin
            ' with and/or. Rows with Serial 0 are never returned.
            .Append(" From [IMExpMoves] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters also fills PList with the parameters that its text refers to. They are
            ' moved onto the command below.
            .Append(Getfilters(Filters, PList))
            ' Every selected column must appear in GroupBy, because the select list holds no
            ' aggregates and SQL Server rejects a non-grouped column.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not UseRowNumber Then
                ' Without paging the order by comes last. GetSortQuery returns an empty string
                ' when there are no sort columns and no random order.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Closes the CTE and starts the outer query that reads one page from it.
                .Append(")select ")
                ' A snapshot of the text so far, from "with tbl as (" through ")select ". It is
                ' reused below to start the count statement over the same CTE.
                Dim CTEStr As String = .ToString
                If ResultsCount > 0 Then
                    ' top limits the page after the between filter. For example, between 1 and 50
                    ' with ResultsCount 10 returns at most rows 1 to 10.
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' Enable is already known to be True in this branch, so the filter is always
                ' written. FromValue and ToValue are converted with CInt and written into the
                ' text. For example, 21 and 40 give "where RowNumber between 21 and 40", the
                ' second page of 20 rows.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                ' Ordering by RowNumber returns the page in the order set by the over clause.
                .Append(" order by RowNumber")
                ' Adds a second statement after a semicolon that repeats the CTE and selects
                ' "count(*) as RowsCount from tbl". The total matching rows before paging
                ' therefore comes back as a second result set, which becomes table d1.
                .Append(";").Append(CTEStr).Append(" count(*) as RowsCount from tbl")
                CTEStr = Nothing
            End If
        End With
        ' The DataSet is named D, and its tables are renamed d0, d1 after filling.
        DS = New DataSet("D")
        Con = Nothing
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            ' Without a transaction the connection is left closed here. SqlDataAdapter.Fill opens
            ' a closed connection and closes it again afterwards. A transaction's connection must
            ' already be open.
            Con = DBTrans.Connection
        End If
        Using Cmd As New SqlCommand(SQLStr.ToString, Con)
            SQLStr = Nothing
            ' Parameters that Getfilters created for filter values are moved onto this command.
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
            Using Adapter As New SqlDataAdapter(Cmd)
                Try
                    ' Each result set of the batch becomes one table, in statement order.
                    Adapter.Fill(DS)
                    For i As Integer = 0 To DS.Tables.Count - 1
                        ' Tables are renamed by position: the data is always d0, and the row count
                        ' from paging is d1.
                        DS.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::IMExpMoves.GetDataTable")
                    ' Outside a transaction the error is only logged, and the DataSet may have no
                    ' tables, which callers must check before using Tables(0). Inside a
                    ' transaction it is thrown with the full exception text as the message.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return DS
    End Function

    ''' <summary>
    ''' Writes a DataTable's pending changes to IMExpMoves inside one transaction. Added rows are
    ''' inserted and receive their new Serial, Modified rows are updated by PrimaryColumn, Deleted
    ''' rows go through DeleteItem, and rows in other states are skipped. Only the columns in
    ''' Columns are written, and the table must contain each of them plus Serial. AcceptChanges is
    ''' not called, so the row states stay as they were after saving.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Con As SqlConnection
        Dim ValuesStr As StringBuilder
        Dim InsertStr As New StringBuilder("Insert Into IMExpMoves (")
        Dim Done As Boolean
        Dim UpdateStr As New StringBuilder("Update IMExpMoves set ")
        ValuesStr = New StringBuilder
        Dim InTrans As Boolean
        ' Builds three texts in one pass. For example, Columns Amount and Coin with PrimaryColumn
        ' Serial give "Insert Into IMExpMoves ([Amount],[Coin]) values (@Amount,@Coin); set
        ' @newcode=@@identity" and "Update IMExpMoves set Amount=@Amount,Coin=@Coin where
        ' Serial=@Serial".
        For Each col As EnumColumns In Columns
            InsertStr.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If ValuesStr.Length <> 0 Then ValuesStr.Append(",")
            ValuesStr.Append("@").Append(GetColumnName(col))
            UpdateStr.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        ' Drops the comma after the last column name before the bracket is closed.
        InsertStr.Remove(InsertStr.Length - 1, 1)
        InsertStr.Append(") values (").Append(ValuesStr.ToString).Append("); set @newcode=@@identity")
        ValuesStr = Nothing
        UpdateStr.Remove(UpdateStr.Length - 1, 1)
        ' The where parameter is named after the key column, so its value is bound separately for
        ' each Modified row below.
        UpdateStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Con = Nothing
        InTrans = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InTrans = True
        End If
        ' Created with empty text, because the statement is chosen per row below.
        Using Cmd As New SqlCommand("", Con)
            Try
                If Not InTrans Then
                    Con.Open()
                    ' DBTrans is ByRef, so during the call the caller's variable holds the
                    ' transaction started here. It is set back to Nothing before returning.
                    DBTrans = Con.BeginTransaction
                End If
                ' One command serves every row and is tied to the transaction, whether it was
                ' passed in or started above.
                Cmd.Transaction = DBTrans
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                Cmd.CommandText = InsertStr.ToString
                            Else
                                Cmd.CommandText = UpdateStr.ToString
                            End If
                            With Cmd.Parameters
                                ' Parameters are cleared for each row because the command and the
                                ' parameter names are reused.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    ' Values come from the row's current version. A DBNull cell is
                                    ' sent as a database NULL.
                                    .AddWithValue("@" & GetColumnName(col), Row(GetColumnName(col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' Only updates bind the key. Inserts bind the @newcode output
                                    ' instead.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            ' A failure here jumps to the Catch, and the rows after this one are
                            ' not processed.
                            Cmd.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' Writes the new identity into the row's Serial column. The row
                                ' stays in the Added state because AcceptChanges is not called.
                                Row(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so Serial comes from
                            ' the Original version. Inside this transaction DeleteItem throws on
                            ' failure, which ends the loop through the Catch below.
                            DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not InTrans Then
                    DBTrans.Commit()
                    Con.Close()
                End If
                ' True only after every row was written and, when this call owned the transaction,
                ' committed.
                Done = True
            Catch ex As Exception
                LogError(ex, " ::IMExpMoves.UpdateDataTable")
                Done = False
                ' With the caller's transaction the failure is thrown for the caller to roll back.
                ' Otherwise the whole batch is rolled back, so no change from the table is kept.
                If InTrans Then Throw New Exception
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            Finally
                ' Like DeleteSomeItems, the ByRef variable is reset and the connection disposed
                ' only when this call began the transaction.
                If Not InTrans Then DBTrans = Nothing : Con.Dispose()
            End Try
        End Using
        Return Done
    End Function

    Public Function UpdateData(ByVal Columns As List(Of ColumnsData), ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Con As SqlConnection
        Dim PList As List(Of SqlParameter)
        Dim Done As Boolean
        Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
        PList = New List(Of SqlParameter)
        Dim InTrans As Boolean
        With SQLStr
            For Each col As ColumnsData In Columns
                ' Columns must not be empty. With no assignment, the Remove below only drops the
                ' space after "set", and the statement fails.
                .Append(GetColumnName(col.Column)).Append("=@").Append(GetColumnName(col.Column)).Append("Value,")
            Next
            .Remove(SQLStr.Length - 1, 1)
            ' "where Serial<>0" lets every filter begin with and/or, as in GetDataTable.
            .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
        End With
        Con = Nothing
        InTrans = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InTrans = True
        End If
        Using Cmd As New SqlCommand(SQLStr.ToString, Con)
            SQLStr = Nothing
            If PList.Count > 0 Then
                For Each Param As SqlParameter In PList
                    Cmd.Parameters.Add(Param)
                Next
                PList.Clear()
            End If
            PList = Nothing
            For Each col As ColumnsData In Columns
                ' Value parameters are added after the filter parameters. Their order does not
                ' matter because SqlClient binds parameters by name.
                Cmd.Parameters.AddWithValue("@" & GetColumnName(col.Column) & "Value", col.Value)
            Next
            If InTrans Then
                Cmd.Transaction = DBTrans
            End If
            Try
                If Not InTrans Then Con.Open()
                Cmd.ExecuteNonQuery()
                If Not InTrans Then Con.Close()
                Done = True
            Catch ex As Exception
                LogError(ex, " ::IMExpMoves.UpdateData")
                ' The failure is not thrown, even inside a caller's transaction, so the caller
                ' must check the Boolean before committing.
                Done = False
            Finally
                If Not InTrans Then Con.Dispose()
            End Try
        End Using
        Return Done
    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction or random order and turns each row of the first
    ''' table into an IMExpMoveInfo. Any failure, including a query error that leaves no table, is
    ''' logged and returns Nothing rather than an empty list. When paging is used, the RowNumber
    ''' column has no field and is ignored.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of IMExpMoveInfo)
        Dim Lst As New List(Of IMExpMoveInfo)
        Try
            ' Tables(0) throws when the query failed and left no table; the Catch below turns that
            ' into Nothing.
            For Each Row As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim Obj As New IMExpMoveInfo
                ' Only the columns in Cols are read. A field whose column was not selected keeps
                ' its default, which is not the stored value.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Serial = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Movedate
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Movedate = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Lc
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Lc = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Movetext
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Movetext = CStr(Row(GetColumnName(col)))
                        Case EnumColumns.Amount
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Amount = CDec(Row(GetColumnName(col)))
                        Case EnumColumns.Coin
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Coin = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Coinrate = CDec(Row(GetColumnName(col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Scode = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Servernow = CDate(Row(GetColumnName(col)))
                        Case EnumColumns.Imetype
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Imetype = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Safemove
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Safemove = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Bankmove
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Bankmove = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Guard
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Guard = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Adjustment
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Adjustment = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.IMExpClassType
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.IMExpClassType = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.AdjMoveID
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.AdjMoveID = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Document
                            If Not IsDBNull(Row(GetColumnName(col))) Then Obj.Document = CInt(Row(GetColumnName(col)))
                    End Select
                Next
                Lst.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: IMExpMoves.GetListDataObj")
            Lst = Nothing
        End Try
        Return Lst
    End Function

    ''' <summary>
    ''' Builds an IMExpMoveInfo from the given values without touching the database or the DataObj
    ''' cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Lc As Integer, ByVal Movetext As String, ByVal Amount As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Imetype As Integer, ByVal Safemove As Integer, ByVal Bankmove As Integer, ByVal Guard As Integer, ByVal Adjustment As Integer, ByVal IMExpClassType As Integer, ByVal AdjMoveID As Integer, ByVal Document As Integer) As IMExpMoveInfo
        Dim Obj As New IMExpMoveInfo
        With Obj
            .Serial = Serial
            .Movedate = Movedate
            .Lc = Lc
            .Movetext = Movetext
            .Amount = Amount
            .Coin = Coin
            .Coinrate = Coinrate
            .Scode = Scode
            .Servernow = Servernow
            .Imetype = Imetype
            .Safemove = Safemove
            .Bankmove = Bankmove
            .Guard = Guard
            .Adjustment = Adjustment
            .IMExpClassType = IMExpClassType
            .AdjMoveID = AdjMoveID
            .Document = Document
        End With
        Return Obj
    End Function

    ''' <summary>
    ''' One condition for Getfilters. ColName and Operation give the column and the operator.
    ''' DataType decides how KeyValue is written: inline for Int and ListOfInteger, as parameters
    ''' for the rest. ConditionType is the and/or written before the condition, Position adds an
    ''' optional bracket, and ContainsType joins the words of a Contains search.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' Declared without a type, so it is an Object that holds whatever the DataType needs: a
        ''' RangeInfo for RangeValues, a list for ListOfInteger, or DBNull to write null for Int.
        ''' </summary>
        Public KeyValue = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        'This is to specify how many brackets in the query.
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only when Operation is Contains, where it is passed to GetSearchQuery.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub

        ''' <summary>
        ''' With the defaults, the condition is joined with and and written without brackets.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One key of the order by that GetSortQuery writes, descending when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub

    End Class

    ''' <summary>
    ''' A column and the value that UpdateData assigns to it. Value is bound as a parameter, so
    ''' DBNull.Value writes NULL.
    ''' </summary>
    Public Class ColumnsData
        Public Column As EnumColumns
        Public Value As Object
        Public Sub New()
        End Sub

        Public Sub New(ByVal Column_ As EnumColumns, ByVal Value_ As Object)
            Me.Column = Column_
            Me.Value = Value_
        End Sub

    End Class


#End Region

#Region "Properties"

    ''' <summary>
    ''' As the default property, dao(Serial) reads or writes Movedate. The getter returns the cached
    ''' record when it holds this Serial. Otherwise it calls LoadItem, which also caches the
    ''' result. The setter updates this column for Serial, an
    ''' Integer joined into the SQL as digits, and then updates the cache.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movedate
            Return CheckLoaded(LoadItem(Serial), Serial).Movedate
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False nothing is written to the database, and only the cache step
            ' below can change anything.
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Movedate)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is rethrown before the cache
                        ' is touched. On its own connection it is logged and rethrown, so the
                        ' cache below is not updated either.
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Movedate")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cached record with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Works like Movedate above, for the Lc column. With UpdateDB False only the cached record
    ''' changes; with UpdateInternalObj False only the database does.
    ''' </summary>
    Public Property Lc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Lc
            Return CheckLoaded(LoadItem(Serial), Serial).Lc
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Lc)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        ' Only a failure on a connection this setter opened is logged here. Inside
                        ' a transaction the wrapping exception keeps the original as its
                        ' InnerException.
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Lc")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Lc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate for the string column Movetext. The getter can return the empty
    ''' default when the cached record holds no text.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movetext
            Return CheckLoaded(LoadItem(Serial), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Movetext)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Movetext")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Decimal Amount column. The parameter type is taken from the Decimal
    ''' value, so no rounding happens in this code.
    ''' </summary>
    Public Property Amount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Amount
            Return CheckLoaded(LoadItem(Serial), Serial).Amount
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Amount)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Amount")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Amount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read-from-cache-or-load and write-by-Serial pattern for the Coin column.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coin
            Return CheckLoaded(LoadItem(Serial), Serial).Coin
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Coin)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Coin")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Decimal Coinrate column. The setter writes only this column and leaves
    ''' Amount unchanged.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coinrate
            Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Coinrate)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Coinrate")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Scode column.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Scode)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Scode")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for Servernow. SaveData never writes this column, so this setter, UpdateData
    ''' and UpdateDataTable are how this class changes it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Servernow)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Servernow")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Imetype column.
    ''' </summary>
    Public Property Imetype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Imetype
            Return CheckLoaded(LoadItem(Serial), Serial).Imetype
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Imetype)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Imetype")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Imetype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Safemove column.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Safemove
            Return CheckLoaded(LoadItem(Serial), Serial).Safemove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Safemove)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Safemove")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safemove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Bankmove column.
    ''' </summary>
    Public Property Bankmove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Bankmove
            Return CheckLoaded(LoadItem(Serial), Serial).Bankmove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Bankmove)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Bankmove")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bankmove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Guard column.
    ''' </summary>
    Public Property Guard(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Guard
            Return CheckLoaded(LoadItem(Serial), Serial).Guard
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Guard)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Guard")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Guard = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Adjustment column.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Adjustment
            Return CheckLoaded(LoadItem(Serial), Serial).Adjustment
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Adjustment)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Adjustment")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Adjustment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the IMExpClassType column, which
    ''' GetImExpMovesForSepcificVoucher_NoExHandling also selects.
    ''' </summary>
    Public Property IMExpClassType(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.IMExpClassType
            Return CheckLoaded(LoadItem(Serial), Serial).IMExpClassType
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.IMExpClassType)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.IMExpClassType")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.IMExpClassType = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the AdjMoveID column.
    ''' </summary>
    Public Property AdjMoveID(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.AdjMoveID
            Return CheckLoaded(LoadItem(Serial), Serial).AdjMoveID
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.AdjMoveID)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.AdjMoveID")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.AdjMoveID = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern for the Document column. Rows for one Document are also read and deleted by the
    ''' two voucher methods at the end of the class.
    ''' </summary>
    Public Property Document(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Document
            Return CheckLoaded(LoadItem(Serial), Serial).Document
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim SQLStr As New StringBuilder("Update IMExpMoves set ")
                ColName = GetColumnName(EnumColumns.Document)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    InTrans = True
                End If
                Using Cmd As New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not InTrans Then Con.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::IMExpMoves.Document")
                        Throw
                    Finally
                        If Not InTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property

#End Region

#Region "Text Info. And general functions"
    ''' <summary>
    ''' Gives the SQL column name used in every statement and reader lookup. Each name equals its
    ''' member's name, and NoColumnName gives an empty string. Case Else returns the member's text,
    ''' which for a number outside the enum is its digits, so 99 gives "99".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Lc : Return "Lc"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Amount : Return "Amount"
            Case EnumColumns.Coin : Return "Coin"
            Case EnumColumns.Coinrate : Return "Coinrate"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Imetype : Return "Imetype"
            Case EnumColumns.Safemove : Return "Safemove"
            Case EnumColumns.Bankmove : Return "Bankmove"
            Case EnumColumns.Guard : Return "Guard"
            Case EnumColumns.Adjustment : Return "Adjustment"
            Case EnumColumns.IMExpClassType : Return "IMExpClassType"
            Case EnumColumns.AdjMoveID : Return "AdjMoveID"
            Case EnumColumns.Document : Return "Document"
            Case EnumColumns.NoColumnName : Return ""
            Case Else : Return Col.ToString
        End Select

    End Function



#End Region

#Region "Selecting"
    ''' <summary>
    ''' Returns an order by clause for the sort list, or an empty string when there is none. For
    ''' example, Amount descending then Coin gives " order by [Amount] desc,[Coin]". With
    ''' RandomResults, newid() is added as a final key, or it becomes the only key: " order by
    ''' newid() ".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SQLStr As New StringBuilder
        With SQLStr
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each col As SortColumn In SortCols
                    .Append("[").Append(Me.GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort key.
                .Remove(SQLStr.Length - 1, 1)
            End If

            If RandomResults Then
                ' The length test shows whether an order by was already written, so newid()
                ' becomes one more key instead of a second order by.
                If SQLStr.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SQLStr.ToString
    End Function

    ''' <summary>
    ''' Turns Filters into SQL text that follows "where Serial&lt;&gt;0 " and collects value
    ''' parameters in PList. Each criterion writes, in order: its and/or, an optional "(", the
    ''' column, the operation, the value and an optional ")". A Nothing list gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SQLStr As New StringBuilder

        If Not IsNothing(Filters) Then
            With SQLStr
                Dim ParamsNames As New List(Of String) 'To ensure no two parameters with the same name
                Dim ParamName As String = "               'Column name to be filtered"
                Dim MyBool As Boolean = True
                For Each _col As Criteria In Filters
                    ' MyBool is reset for each criterion. Only a RangeValues criterion whose
                    ' RangeInfo is disabled is skipped, together with its and/or and its brackets.
                    MyBool = True
                    'Range Values Logic
                    If _col.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(_col.KeyValue) Then
                            ' For this data type KeyValue must hold a RangeInfo, since CType
                            ' converts it before Enable is read.
                            MyBool = CType(_col.KeyValue, RangeInfo).Enable
                        End If
                    End If

                    If MyBool Then

                        ' Empty_ writes no joiner, so this criterion's text follows the previous
                        ' text directly.
                        Select Case _col.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        'Handling the brackets 
                        Select Case _col.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        '--> Begin Contains Function
                        If _col.Operation = EnumOperation.Contains Then
                            ' For Contains, GetOperation's text wraps the column and the value:
                            ' the operation text, "(", the column, ", ", the parameter and,
                            ' further down, ")".
                            .Append(Me.GetOperation(_col.Operation)).Append("(")
                        End If

                        ' NoColumnName writes no column, so the operation and the value follow the
                        ' joiner or bracket directly.
                        If _col.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(_col.ColName))
                        End If

                        Select Case _col.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation

                            Case Else
                                ' NO_Operation writes no operator text between the column and the
                                ' value.
                                .Append(Me.GetOperation(_col.Operation))
                        End Select
                        '<-- End Contains Function


                        Select Case _col.DataType
                            Case EnumDataType.Txt
                                ' Text, range and other values go through SQL parameters. Int and
                                ' list values are written into the statement as text.
                                ParamName = GetSqlParameterName(ParamsNames, GetColumnName(_col.ColName))

                                If _col.Operation = EnumOperation.Contains Then ' This is a full text search case.
                                    PList.Add(New SqlParameter("@" & ParamName, GetSearchQuery(_col.KeyValue.ToString, _col.ContainsType)))
                                Else
                                    PList.Add(New SqlParameter("@" & ParamName, _col.KeyValue.ToString))
                                End If

                                .Append("@").Append(ParamName)

                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(_col.KeyValue))

                            Case EnumDataType.Int
                                ' DBNull writes the word null after the operator. Any other value
                                ' is converted with CInt and written as digits, so 12 becomes 12
                                ' in the text.
                                If IsDBNull(_col.KeyValue) Then
                                    .Append("null")
                                Else
                                    .Append(CInt(_col.KeyValue))
                                End If

                            Case EnumDataType.RangeValues
                                ' Always True here, because a disabled range was skipped above.
                                If MyBool Then
                                    With CType(_col.KeyValue, RangeInfo)
                                        ' The pair is written as "@From And @To", the shape a
                                        ' between operation needs.
                                        ParamName = GetSqlParameterName(ParamsNames, GetColumnName(_col.ColName))
                                        PList.Add(New SqlParameter("@" & ParamName, .FromValue))
                                        SQLStr.Append("@").Append(ParamName).Append(" And ")
                                        ' Names repeat through GetSqlParameterName. Two ranges on
                                        ' Movedate get Movedate and Movedate1, then Movedate11 and
                                        ' Movedate111.
                                        ParamName = GetSqlParameterName(ParamsNames, GetColumnName(_col.ColName))
                                        PList.Add(New SqlParameter("@" & ParamName, .ToValue))
                                        SQLStr.Append("@").Append(ParamName)
                                    End With
                                End If

                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type binds KeyValue as one more parameter.
                                ParamName = GetSqlParameterName(ParamsNames, GetColumnName(_col.ColName))
                                PList.Add(New SqlParameter("@" & ParamName, _col.KeyValue))
                                .Append("@").Append(ParamName)

                        End Select
                        '--> Begin Contains Function
                        Select Case _col.Operation
                            ' Closes the bracket opened after the Contains operation text, before
                            ' any closing bracket from Position.
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        '<-- End Contains Function

                        'Handling the brackets
                        Select Case _col.Position
                            ' A CloseBracket here ends a group opened by an OpenBracket on an
                            ' earlier criterion.
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        ' Empty when Filters is Nothing or every criterion was skipped.
        Return SQLStr.ToString
    End Function

    ''' <summary>
    ''' Returns ColName if it is unused; otherwise it appends "1" until the name is new. The chosen
    ''' name is recorded in the shared ParamsNames list. For example, with Amount and Amount1
    ''' already taken, Amount yields Amount11.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim Cname As String = ColName
        If ParamsNames.Contains(ColName) Then
            Cname = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return Cname
    End Function

    ''' <summary>
    ''' Builds a full-text condition from words split on spaces. Outside quotes, words are
    ''' joined by And or Or as ContainsType says, with no joiner for other values. Inside a quoted
    ''' phrase, words are joined by near. With And_, cheap "red car" fast becomes cheap And "red
    ''' near car" And fast.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SQLStr As New StringBuilder
        ' Runs of spaces produce no empty words, so an empty or blank Str gives an empty result.
        Dim WordsList() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim ExactPhraseFlag As Boolean = False
        With SQLStr
            For i = 0 To WordsList.Length - 1
                If i <> 0 Then
                    If ExactPhraseFlag Then
                        ' A word that is a lone quote mark gets no near on either side. For
                        ' example, `" red car "` becomes `"red near car"`.
                        If (Not WordsList(i - 1) = """" And Not WordsList(i) = """") Then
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

                ' A word with an odd number of quote marks opens or closes a phrase. The flag
                ' flips after this word's joiner was chosen, so a word that opens a phrase is
                ' still joined with And/Or, and a word that closes one is joined with near.
                If (WordsList(i).Length - WordsList(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If ExactPhraseFlag Then
                        ExactPhraseFlag = False
                    Else
                        ExactPhraseFlag = True
                    End If
                End If

                ' Words carry no spaces of their own; all spacing comes from the joiners.
                SQLStr.Append(WordsList(i))
            Next
        End With
        Return SQLStr.ToString
    End Function

    Public Function StripNoiseWords(ByVal s As String) As String
        ' Whole words are matched between word boundaries, each with at most one surrounding
        ' space. The list covers common English words, single letters and single digits.
        Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Every match is replaced by one space, ignoring case. For example, "The red car" becomes
        ' " red car" before trimming.
        Dim result As String = System.Text.RegularExpressions.Regex.Replace(s, noisewords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses the spaces left by the removals, and Trim then removes them from both ends,
        ' giving "red car" in the example above.
        result = System.Text.RegularExpressions.Regex.Replace(result, "\s+", " ")
        Return result.Trim
    End Function

#End Region

#Region "Selecting Intances"
    ''' <summary>
    ''' Drops the cached record once. The disposing flag is not used, because nothing else is held
    ''' between calls.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Procedure : Dispose
            ' Notes     : Release any object references
            Me.DataObj = Nothing

        End If
        ' Marks the object as disposed whether or not it already was.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Builds a two-column table, name and serial, with one row for each category except
    ''' Show_All_NoFilter. serial holds the category's enum number, from LC_Expenses 0 to Customs 3,
    ''' and name holds its text in the current language. AcceptChanges leaves every row Unchanged,
    ''' so the table starts with no pending changes.
    ''' </summary>
    Public Shared Function GetIMExpMovesCategories_DataTable() As DataTable
        Dim DT As New DataTable("d")
        With DT.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
        End With

        With DT.Rows
            .Add(GetImExpMoveCategoryName(EnumIMExpMoves_Category.LC_Expenses), EnumIMExpMoves_Category.LC_Expenses)
            .Add(GetImExpMoveCategoryName(EnumIMExpMoves_Category.SalesTaxes), EnumIMExpMoves_Category.SalesTaxes)
            .Add(GetImExpMoveCategoryName(EnumIMExpMoves_Category.IncomeTaxes), EnumIMExpMoves_Category.IncomeTaxes)
            .Add(GetImExpMoveCategoryName(EnumIMExpMoves_Category.Customs), EnumIMExpMoves_Category.Customs)
        End With

        DT.AcceptChanges()
        Return DT
    End Function

    ''' <summary>
    ''' Reads Amount, Coin, Coinrate, Movetext, IMExpClassType, Imetype and, when ShowScodeColumn is
    ''' True, Scode for every row whose Document equals DocumentID_. No transaction is passed, so a
    ''' query error leaves no table, and Tables(0) then throws to the caller.
    ''' </summary>
    Public Function GetImExpMovesForSepcificVoucher_NoExHandling(ByVal DocumentID_ As Integer, ByVal ShowScodeColumn As Boolean) As DataTable
        Dim Cols As New List(Of EnumColumns)
        Dim Filters As New List(Of Criteria)

        With Cols
            .Add(EnumColumns.Amount)
            .Add(EnumColumns.Coin)
            .Add(EnumColumns.Coinrate)
            .Add(EnumColumns.Movetext)
            .Add(EnumColumns.IMExpClassType)
            .Add(EnumColumns.Imetype)
            If ShowScodeColumn Then .Add(EnumColumns.Scode)
        End With
        With Filters
            ' An Int criterion, so the document id is written into the SQL as digits. The
            ' remaining arguments repeat the constructor defaults.
            .Add(New Criteria(EnumColumns.Document, EnumDataType.Int, DocumentID_, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets, EnumCondition_And_Or.And_))
        End With
        Return GetDataTable(Cols, Filters).Tables(0)
    End Function

    ''' <summary>
    ''' Deletes every row for one Document inside the given transaction, whose connection must be
    ''' open. Errors reach the caller unlogged. A DocumentID_ of 0 does nothing, so rows with
    ''' Document 0 are never removed here.
    ''' </summary>
    Public Sub DeleteIMExpMovesForSpecificVoucher_InTrans_NoExHandling(ByVal DocumentID_ As Integer, ByVal DBTrans_ As SqlTransaction)
        If DocumentID_ <> 0 Then
            ' Both the connection and the transaction come from DBTrans_, so the caller's rollback
            ' undoes this delete.
            Using DelCmdTxt As New SqlCommand("delete from imexpmoves where document=@document", DBTrans_.Connection, DBTrans_)
                With DelCmdTxt.Parameters
                    .AddWithValue("@document", DocumentID_)
                End With
                DelCmdTxt.ExecuteNonQuery()
            End Using
        End If
    End Sub

    ''' <summary>
    ''' Returns the category's text for the language in Softex_Library_Variables_and_Routines.Lang,
    ''' which covers Ar_EG and En_US. Any other language, or a category with no case such as
    ''' Show_All_NoFilter, falls through to the final return.
    ''' </summary>
    Public Shared Function GetImExpMoveCategoryName(ByVal _IMType As EnumIMExpMoves_Category) As String
        Select Case _IMType
            Case EnumIMExpMoves_Category.Customs
                ' The language is read at call time, so the same category can give different text
                ' after the shared setting changes.
                Select Case Softex_Library_Variables_and_Routines.Lang
                    Case Softex_Library_Variables_and_Routines.EnumLang.Ar_EG : Return "جمارك"
                    Case Softex_Library_Variables_and_Routines.EnumLang.En_US : Return "Customs"
                End Select
            Case EnumIMExpMoves_Category.LC_Expenses
                Select Case Softex_Library_Variables_and_Routines.Lang
                    Case Softex_Library_Variables_and_Routines.EnumLang.Ar_EG : Return "مصروفات"
                    Case Softex_Library_Variables_and_Routines.EnumLang.En_US : Return "Expenses"
                End Select
            Case EnumIMExpMoves_Category.SalesTaxes
                Select Case Softex_Library_Variables_and_Routines.Lang
                    Case Softex_Library_Variables_and_Routines.EnumLang.Ar_EG : Return "ضرائب مبيعات"
                    Case Softex_Library_Variables_and_Routines.EnumLang.En_US : Return "Sales Taxes"
                End Select
            Case EnumIMExpMoves_Category.IncomeTaxes
                Select Case Softex_Library_Variables_and_Routines.Lang
                    Case Softex_Library_Variables_and_Routines.EnumLang.Ar_EG : Return "ضرائب الأرباح"
                    Case Softex_Library_Variables_and_Routines.EnumLang.En_US : Return "Income Taxes"
                End Select
        End Select
        Return "No Translation Found"
    End Function


End Class
