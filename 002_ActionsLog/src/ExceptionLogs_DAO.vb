' Reads and writes the ExceptionsLog table. SaveData inserts a row through the AddExceptionLog
' stored procedure, either on its own connection or inside a caller's transaction, and turns any
' failure into a SaveResult instead of throwing. GetDataTable builds a select as text from column
' enums, Criteria, SortColumn lists and a group-by list, with optional paging through Row_number.
' Getfilters writes the where conditions and fills a parameter list, which GetDataTable then
' attaches to the command. GetColumnName supplies both the SQL column names and the stems of
' parameter names, and GetSearchQuery shapes the text of Contains criteria.
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

Public Class ExceptionLogs_DAO
    inherits ZallevexDAO
    Implements IDisposable

    ''' <summary>
    ''' The connection string and database name go to the base class; SaveData and GetDataTable read
    ''' the connection string back as ConStr.
    ''' </summary>
    Public Sub New(_ConStr As String, _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Only Dispose(Boolean) reads and sets this flag.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Members map to ExceptionsLog columns through GetColumnName. In Getfilters, NoColumnName
    ''' writes no column, leaving only the operator and value.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Servernow
        Description
        Source
        NoColumnName
    End Enum
    Public Enum EnumDeleteExceptionsLog
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Plain holder for one log row; GetObject fills it field by field.
    ''' </summary>
    Public Class ExceptionsLoginfo
        Public Serial As Integer
        Public Servernow As Date
        Public Description As String = ""
        Public Source As String = ""
    End Class

    ''' <summary>
    ''' One where condition for Getfilters. DataType decides how KeyValue is written: Txt,
    ''' RangeValues and other types become parameters, while Int and ListOfInteger go into the text.
    ''' A field left as Nothing holds its enum's zero value, which for ColName is Serial.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As ZallevexDAO.EnumDataType = Nothing
        ''' <summary>
        ''' A RangeValues criterion must hold a RangeInfo here, since Getfilters casts it directly.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As ZallevexDAO.EnumOperation = Nothing
        Public ConditionType As ZallevexDAO.EnumCondition_And_Or = Nothing
        Public Position As ZallevexDAO.EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only for Contains criteria, where GetSearchQuery joins the search words with And or
        ''' Or according to it.
        ''' </summary>
        Public ContainsType As ZallevexDAO.EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' By default the condition is joined with And, gets no brackets, and its search words are
        ''' joined with And.
        ''' </summary>
        Public Sub New(Column As EnumColumns, DataType_ As ZallevexDAO.EnumDataType, Value As Object, Operation_ As ZallevexDAO.EnumOperation,
                    Optional CondType As ZallevexDAO.EnumCondition_And_Or = ZallevexDAO.EnumCondition_And_Or.And_,
                    Optional ConditionPosition As ZallevexDAO.EnumConditionPosition = ZallevexDAO.EnumConditionPosition.NoBrackets,
                    Optional ByVal ContainsSearchType As ZallevexDAO.EnumCondition_And_Or = ZallevexDAO.EnumCondition_And_Or.And_)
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
    ''' One order-by entry; GetSortQuery brackets the column name and adds desc when IsDesc is set.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Without DBTrans the method opens, closes and disposes its own connection. With DBTrans it
    ''' uses that transaction's connection as it stands and leaves opening, closing and ending it to
    ''' the caller.
    ''' </summary>
    Public Function SaveData(Description As String, Source As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Result As New SaveResult
        Dim conn As SqlConnection = Nothing
        Dim InternalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            ' InternalTrans marks that a caller's transaction is in use; each later branch tests
            ' it.
            InternalTrans = True
        End If

        Using cmd As New SqlCommand("AddExceptionLog", conn)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Parameter names come from GetColumnName, giving @Description and @Source.
                .AddWithValue("@" & GetColumnName(EnumColumns.Description), Description)
                .AddWithValue("@" & GetColumnName(EnumColumns.Source), Source)
            End With
            ' The command must be enlisted explicitly, because SqlClient rejects a command on a
            ' connection with a pending local transaction unless Transaction is set.
            If InternalTrans Then
                cmd.Transaction = DBTrans
            End If
            Try
                If InternalTrans = False Then
                    conn.Open()
                End If
                cmd.ExecuteNonQuery()
                If InternalTrans = False Then
                    conn.Close()
                End If
                Result.Finish(0, ZallevexDAO.Result.Success, "")
            Catch ex As SqlException
                ' 2601 is SQL Server's duplicate-key error for a unique index and is reported as
                ' SavedBefore. Every other failure, SQL or not, becomes Error_ with no message.
                If ex.Number = 2601 Then
                    Result.Finish(0, ZallevexDAO.Result.SavedBefore, "")
                Else
                    Result.Finish(0, ZallevexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                Result.Finish(0, ZallevexDAO.Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed; the caller's connection is
                ' left as it was for the rest of its transaction.
                If InternalTrans = False Then
                    conn.Dispose()
                End If
            End Try
        End Using
        Return Result
    End Function
    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. Without paging there is one
    ''' table. With RowNumber enabled there are two: d0 holds the page and d1 holds a single
    ''' RowsCount over all matching rows. Cols must not be empty, since the column list is built
    ''' from it and paging may fall back to its first entry.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of ExceptionLogs_DAO.Criteria),
                                 Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0,
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                 Optional ByVal RandomResults As Boolean = False,
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As DataSet
        Dim Str As New StringBuilder
        Dim PList As New List(Of SqlParameter)

        ' Paging is on only when RowNumber is given and enabled.
        Dim GetRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                GetRowNumber = True
            End If
        End If

        With Str
            ' With paging, the select is wrapped in a common table expression named tbl and top is
            ' applied later to the outer select. Without paging, top goes straight into this
            ' select.
            If GetRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Each column is followed by a comma. The paging branch keeps the last comma before
            ' Row_number, and the other branch removes it.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If GetRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim SortColumnExist As Boolean = True
                If Not IsNothing(SortColumns) AndAlso SortColumns.Count > 0 Then
                    ' GetSortQuery starts its text with " order by ", which is cut off here
                    ' because the over clause already wrote order by. With RandomResults, the
                    ' numbering also orders by newid().
                    .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    SortColumnExist = False
                End If

                ' EnumColumns contains Serial, so numbering falls back to serial unless a group by
                ' leaves serial out; then it falls back to the first column.
                If SortColumnExist = False Then
                    Dim ColumnsArr() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColumnsArr.Length - 1
                        If ColumnsArr(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortColumnExist = True
                            Exit For
                        End If
                    Next
                    If SortColumnExist = False Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' RowNumber is the alias the outer query filters and orders on.
                .Append(") as 'RowNumber'")
            Else
                ' Removes the comma after the last column.
                .Remove(.Length - 1, 1)
            End If

            ' The fixed Serial<>0 condition lets every criterion start with its own and or or
            ' connector.
            .Append(" From [ExceptionsLog] where " & GetColumnName(EnumColumns.Serial) & "<>0 ")
            ' Getfilters adds to PList the parameters its text refers to; they are attached to the
            ' command below.
            .Append(Getfilters(Filters, PList))

            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each G As EnumColumns In GroupBy
                    .Append(GetColumnName(G)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not GetRowNumber Then
                ' Without paging, sorting is applied directly; GetSortQuery returns an empty
                ' string when there are no sort columns and no random order.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' SelectQuery captures all the text so far, the whole "with tbl as (...) select",
                ' so the count statement can repeat the same common table expression.
                .Append(")select ")
                Dim SelectQuery As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If

                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Example: FromValue 11 and ToValue 20 give "where RowNumber between 11 and 20
                    ' order by RowNumber", so the page is rows 11 to 20 of the numbering,
                    ' inclusive. ResultsCount, if set, caps it further.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue)).Append(" order by RowNumber")
                End If
                ' The second statement reuses the captured text and ends in "count(*) as RowsCount
                ' from tbl", counting all filtered rows regardless of the page or top.
                .Append(";").Append(SelectQuery).Append(" count(*) as RowsCount from tbl")
            End If
        End With

        Dim ds As New DataSet("D")

        Using conn As New SqlConnection(ConStr)
            Using cmd As New SqlCommand(Str.ToString, conn)
                ' Parameters move to the command and the list is cleared, since a SqlParameter can
                ' belong to only one parameter collection at a time.
                If PList.Count > 0 Then
                    For Each PR As SqlParameter In PList
                        cmd.Parameters.Add(PR)
                    Next
                    PList.Clear()
                End If

                Using da As New SqlDataAdapter(cmd)
                    ' A failed query is caught here, so the caller gets the DataSet with whatever
                    ' tables Fill produced, possibly none.
                    Try
                        da.Fill(ds)
                        ' Fill names tables Table, Table1 and so on; they are renamed d0, d1 and
                        ' so on.
                        For i As Integer = 0 To ds.Tables.Count - 1
                            ds.Tables(i).TableName = "d" & i
                        Next
                    Catch ex As Exception
                    End Try
                End Using
            End Using
        End Using

        Return ds
    End Function
    ''' <summary>
    ''' Copies the four values into a new ExceptionsLoginfo without touching the database.
    ''' </summary>
    Public Function GetObject(Serial As Integer, Servernow As Date,
                              Description As String, Source As String) As ExceptionsLoginfo
        Dim Obj As New ExceptionsLoginfo
        With Obj
            .Serial = Serial
            .Servernow = Servernow
            .Description = Description
            .Source = Source
        End With
        Return Obj
    End Function

#Region "Functions"
    ''' <summary>
    ''' The returned names serve both as SQL column names and as parameter-name stems in SaveData
    ''' and Getfilters. Values outside the listed members fall back to ToString.
    ''' </summary>
    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Description : Return "Description"
            Case EnumColumns.Source : Return "Source"
            Case EnumColumns.NoColumnName : Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns either an empty string or text starting with " order by ". Example: Servernow
    ''' descending, then Serial, with RandomResults, gives " order by [Servernow]
    ''' desc,[Serial],newid()".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortStr As New StringBuilder
        With SortStr
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")


                For Each C As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(C.Column)).Append("]").Append(IIf(C.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort column.
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                ' newid() yields a new random value per row, so alone it shuffles the rows; after
                ' real sort columns it only breaks ties.
                If SortStr.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return SortStr.ToString
    End Function

    ''' <summary>
    ''' Each criterion writes, in order: connector, optional open bracket, column, operator, value
    ''' and optional close bracket. A RangeValues criterion whose range is not enabled is skipped
    ''' entirely. Txt, range and other values become parameters named "@" plus the column name and
    ''' PList.Count. Int and list values are written into the text itself.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim filterStr As New StringBuilder
        If Not IsNothing(Filters) Then
            With filterStr
                Dim Add As Boolean = True
                For Each F As Criteria In Filters
                    Add = True
                    ' Only RangeValues criteria can be skipped, and only when their RangeInfo is
                    ' disabled. A skipped criterion adds neither text nor parameters.
                    If F.DataType = ZallevexDAO.EnumDataType.RangeValues AndAlso Not IsNothing(F.KeyValue) Then
                        Add = DirectCast(F.KeyValue, RangeInfo).Enable
                    End If

                    If Add Then
                        ' The connector is written before any bracket, so an OpenBracket criterion
                        ' yields "and (" rather than "( and".
                        Select Case F.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case F.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select

                        ' For Contains, the operator text comes first in the shape of a function
                        ' name, and the column and value become its two arguments:
                        ' operator(column, value).
                        If F.Operation = EnumOperation.Contains Then
                            .Append(GetOperation(F.Operation)).Append("(")
                        End If

                        Select Case F.ColName
                            Case EnumColumns.NoColumnName ' do nothing
                            Case Else : .Append(GetColumnName(F.ColName))
                        End Select

                        Select Case F.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation ' do nothing
                            Case Else : .Append(GetOperation(F.Operation))
                        End Select

                        Select Case F.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own numbered parameter, so two criteria on
                                ' one column don't declare the same name twice.
                                Dim PName As String = "@" & GetColumnName(F.ColName) & PList.Count
                                Select Case F.Operation
                                    ' Contains text goes through GetSearchQuery first; other text
                                    ' operations bind the value as given.
                                    Case EnumOperation.Contains : PList.Add(New SqlParameter(PName, GetSearchQuery(F.KeyValue.ToString, F.ContainsType)))
                                    Case Else : PList.Add(New SqlParameter(PName, F.KeyValue.ToString))
                                End Select

                                .Append(PName)
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(DirectCast(F.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int : .Append(CInt(F.KeyValue))
                            Case EnumDataType.RangeValues
                                If Add Then
                                    With DirectCast(F.KeyValue, RangeInfo)
                                        ' Both names are written before any parameter is added, so
                                        ' they use Count and Count + 1; each Add then reads Count
                                        ' again and lands on the same numbers. Example: with two
                                        ' parameters already listed and column Servernow, the text
                                        ' is @Servernow2 And @Servernow3, bound to FromValue and
                                        ' ToValue.
                                        filterStr.Append("@" & GetColumnName(F.ColName) & PList.Count).Append(" And @").Append(GetColumnName(F.ColName) & (PList.Count + 1))
                                        PList.Add(New SqlParameter("@" & GetColumnName(F.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(F.ColName) & PList.Count, .ToValue))
                                    End With
                                End If

                            Case EnumDataType.No_DATA

                            Case Else
                                ' The name is computed from PList.Count before the Add, so the
                                ' text and the parameter agree.
                                .Append("@" & GetColumnName(F.ColName) & PList.Count)
                                PList.Add(New SqlParameter("@" & GetColumnName(F.ColName) & PList.Count, F.KeyValue))
                        End Select

                        Select Case F.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select

                        ' The close bracket comes after the value and after the Contains closing
                        ' parenthesis.
                        Select Case F.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If

        Return filterStr.ToString
    End Function

    ''' <summary>
    ''' Splits on spaces, dropping empty words, and joins words with And or Or according to ContainsType; Empty_
    ''' joins them with nothing. Inside double quotes, words are joined with near instead. For
    ''' example, "disk full" with And_ gives "disk And full".
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ContainsType As ZallevexDAO.EnumCondition_And_Or = ZallevexDAO.EnumCondition_And_Or.And_) As String
        ' Splitting only on spaces keeps quote marks attached to their words, which the quote
        ' count below relies on.
        Dim Arr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim sb As New StringBuilder
        Dim i As Integer = 0
        Dim withQuotation As Boolean = False
        With sb
            While (i < Arr.Length)

                ' Quoted mode is checked before the current word toggles it, so the word that
                ' opens quotes is joined with And or Or and the next quoted words with near.
                ' Example: quoted disk full splits into two words; the first turns quoted mode on,
                ' full is joined by near, and its closing quote turns it off.
                If (i <> 0) Then
                    If (withQuotation) Then
                        ' A word that is a lone quote mark gets no near on either side.
                        If (Arr(i - 1) <> """" And Arr(i) <> """") Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If

                ' A word with an odd number of quotes toggles quoted mode.
                If (Arr(i).Length - Arr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If withQuotation Then
                        withQuotation = False
                    Else
                        withQuotation = True
                    End If
                End If

                sb.Append(Arr(i))
                i = i + 1

            End While
        End With

        Return sb.ToString
    End Function
    ''' <summary>
    ''' Removes the listed English words, digits and single letters, ignoring case. It then
    ''' collapses whitespace and trims. For example, "the disk is full" gives "disk full".
    ''' </summary>
    Public Function StripNoiseWords(s As String) As String
        ' The word boundaries keep longer words whole, so "theme" survives even though "the" and
        ' "them" are listed.
        Dim DropTheseNoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|" + _
        "being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|" + _
        "into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|" + _
        "since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|" + _
        "were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim stripped As String
        ' Each match, together with up to one whitespace character on either side, becomes one
        ' space, so neighbouring words stay apart.
        stripped = Regex.Replace(s, DropTheseNoiseWords, " ", RegexOptions.IgnoreCase)
        ' Collapses the runs of spaces left by removal, along with tabs and newlines from the
        ' input, to single spaces.
        stripped = Regex.Replace(stripped, "\s+", " ")
        Return stripped.Trim
    End Function
#End Region

#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Releases nothing itself; it only records that Dispose ran.
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
