' Builds and runs read-only T-SQL queries against the View_LCs_DetailedStatments view and maps the
' result rows into small info objects. GetDataTable puts together the select list, a WHERE clause
' from Criteria objects, grouping, sorting and optional row-number paging, with values passed as
' @p parameters. Getfilters and AddFilterParameter add parameters to one shared list that is then
' moved onto the command. GetListDataObj calls GetDataTable and copies only the requested columns
' into View_LCs_DetailedStatmentInfo objects. GetSearchQuery shapes free text for a Contains
' criterion, and StripNoiseWords removes common words from text.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

''' <summary>
''' Data access for the view. Each instance gets a connection string and database name through the
''' base class and holds no query state between calls.
''' </summary>
Public Class View_LCs_DetailedStatments_DAO
    Inherits SoftexDAO
    Implements IDisposable
#Region "Class - View_LCs_DetailedStatment Info"
    ''' <summary>
    ''' One row of the view. Fields keep their defaults of 0 or "" when a column was not selected or
    ''' came back as DBNull, so a zero or empty value can mean "not loaded".
    ''' </summary>
    Class View_LCs_DetailedStatmentInfo

        Public Movedate As Integer
        Public Movetext As String = ""
        Public Expense As Decimal
        Public Valuein As Decimal
        Public Lc As Integer
        Public Flag As String = ""


    End Class
#End Region

    ''' <summary>
    ''' Only cleared in Dispose, and no shown method reads or writes it otherwise.
    ''' </summary>
    Private DataObj As View_LCs_DetailedStatmentInfo = Nothing

#Region "Dispose Code"
    ''' <summary>
    ''' Makes a second Dispose call a no-op for the cleanup branch.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is not checked, so the same cleanup runs whichever way Dispose is
        ' reached.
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
        ' Dispose(True) has already done the cleanup, so the runtime does not need to finalize
        ' this object as well.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
#Region "Constructor"
    ''' <summary>
    ''' GetDataTable opens its own connection from the base class's ConStr when the caller passes no
    ''' transaction.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#End Region

#Region "GetDataTable"
    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. Without paging it holds one
    ''' table, built as select [top N] cols from view where 0 = 0 filters group by order by. With an
    ''' enabled RowNumber range the query is wrapped in a CTE named tbl: table d0 holds the
    ''' requested page ordered by RowNumber, and d1 holds one RowsCount value for the whole unpaged
    ''' result. Cols must not be empty, because the select list and the fallback row-number order
    ''' are taken from it.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        'Build the Query
        Dim Str As New StringBuilder
        Dim Params As New List(Of SqlParameter)

        ' Paging is used only when a RowNumber range is given and enabled. A Nothing or disabled
        ' range gives the plain query.
        Dim BringRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                BringRowNumber = True
            End If
        End If

        With Str
            If BringRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")

                ' In the plain form TOP goes straight after select. In the paging form it is added
                ' to the outer select over tbl instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            ' In the paging form every column keeps its trailing comma, so the Row_number()
            ' expression follows as the last select item.
            If BringRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim SortByCol As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns " order by ..." and only the column part is wanted
                        ' inside over( order by ...). The prefix is therefore cut off by length.
                        ' This branch runs only when SortColumns has items, so the prefix is
                        ' always there.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortByCol = False
                    End If
                Else
                    SortByCol = False
                End If
                If Not SortByCol Then
                    ' EnumColumns has no member named serial, so this search finds nothing and the
                    ' row numbers follow the first requested column.
                    Dim Cols_() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Cols_.Length - 1
                        If Cols_(i).ToLower = "serial" Then
                            .Append("serial")
                            SortByCol = True
                            Exit For
                        End If
                    Next
                    If Not SortByCol Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' With no Row_number() item after the columns, the trailing comma from the column
                ' loop is removed here.
                .Remove(.Length - 1, 1)
            End If
            ' The where 0 = 0 lets each filter begin with its own " and " or " or " with no
            ' special case for the first one.
            .Append(" From [View_LCs_DetailedStatments] where 0 = 0 ")
            .Append(Getfilters(Filters, Params))

            ' GROUP BY is written after the filters and before any ORDER BY. Only the listed
            ' columns are grouped, so selected columns that are not listed must be aggregates or
            ' the server rejects the query.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Col As EnumColumns In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not BringRowNumber Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' The text up to and including ")select " is saved before the outer select list is
                ' added, so it can be repeated later for the count query. Example: Cols {Movedate,
                ' Lc}, range 11 to 20, sort Movedate descending gives "with tbl as (select
                ' Movedate,Lc,Row_number() over ( order by [Movedate] desc) as 'RowNumber' From
                ' [View_LCs_DetailedStatments] where 0 = 0 )select  * from tbl where RowNumber
                ' between 11 and 20 order by RowNumber".
                .Append(")select ")
                Dim mainQuery As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Adding the saved CTE text again, with count(*) as its select list, makes a
                ' second statement in the same batch. It counts every row of tbl, not just the
                ' page, and becomes the second result table.
                .Append(";").Append(mainQuery).Append(" count(*) as RowsCount from tbl")
                mainQuery = Nothing
            End If
        End With


        Dim Ds As New DataSet("D")
        Dim DbConnection As SqlConnection = Nothing

        ' With a transaction, the command runs on that transaction's connection and is enlisted at
        ' the check below. Otherwise a new connection is made, and SqlDataAdapter.Fill opens and
        ' closes it itself because it starts closed.
        If IsNothing(DBTrans) = True Then
            DbConnection = New SqlConnection(ConStr)
        Else
            DbConnection = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(Str.ToString, DbConnection)
            Str = Nothing


            ' The parameters named @p0, @p1 and so on by Getfilters are moved onto the command,
            ' then the builder list is emptied.
            If Params.Count > 0 Then
                For Each p As SqlParameter In Params
                    cmd.Parameters.Add(p)
                Next
                Params.Clear()
            End If
            Params = Nothing

            If IsNothing(DBTrans) = False Then
                cmd.Transaction = DBTrans
            End If


            Using Da As New SqlDataAdapter(cmd)
                Try
                    ' Fill adds one table per result set, in order, so a paging query gives d0 for
                    ' the rows and d1 for the count.
                    Da.Fill(Ds)
                    For Counter As Integer = 0 To Ds.Tables.Count - 1
                        Ds.Tables(Counter).TableName = "d" & Counter
                    Next
                Catch ex As Exception
                    SoftexDAO.LogError(ex, " ::View_LCs_DetailedStatments.GetDataTable")
                    If IsNothing(DBTrans) = False Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using

        Return Ds
    End Function
#End Region

    ''' <summary>
    ''' Runs GetDataTable without random order or a transaction and turns the first table into
    ''' objects. Only the fields for Cols are set, so the columns asked for decide which fields hold
    ''' data. Returns Nothing, not an empty list, when anything fails, and the error is logged.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of View_LCs_DetailedStatmentInfo)

        Dim RetLst As New List(Of View_LCs_DetailedStatmentInfo)

        Try
            Dim Ds As DataSet = GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy)
            Dim R As DataRow
            Dim o As View_LCs_DetailedStatmentInfo
            ' Only table 0 is read. With paging that is the page of rows, and the RowsCount table
            ' is ignored, as is the extra RowNumber column.
            For Each R In Ds.Tables(0).Rows
                o = New View_LCs_DetailedStatmentInfo

                ' Each column is read by the same name that was used in the select list, so the
                ' names and the row columns always line up.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Movedate
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                ' The assignment relies on implicit conversion of the boxed column
                                ' value to the field type. A value that does not convert raises an
                                ' error, and the catch then discards the whole list.
                                o.Movedate = R.Item(GetColumnName(Col))
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                o.Movetext = R.Item(GetColumnName(Col))
                            End If
                        Case EnumColumns.Expense
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                o.Expense = R.Item(GetColumnName(Col))
                            End If
                        Case EnumColumns.Valuein
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                o.Valuein = R.Item(GetColumnName(Col))
                            End If
                        Case EnumColumns.Lc
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                o.Lc = R.Item(GetColumnName(Col))
                            End If
                        Case EnumColumns.Flag
                            If Not IsDBNull(R.Item(GetColumnName(Col))) Then
                                o.Flag = R.Item(GetColumnName(Col))
                            End If
                    End Select
                Next
                RetLst.Add(o)
            Next
        Catch ex As Exception
            SoftexDAO.LogError(ex, " :: View_LCs_DetailedStatments.GetListDataObj")
            ' Any error, including a row that fails to convert, drops all rows that were already
            ' read.
            RetLst = Nothing
        End Try

        Return RetLst
    End Function

    ''' <summary>
    ''' Builds an info object from values given by the caller, with no database access.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal Movetext As String, ByVal Expense As Decimal, ByVal Valuein As Decimal, ByVal Lc As Integer, ByVal Flag As String) As View_LCs_DetailedStatmentInfo

        Dim RetObj As New View_LCs_DetailedStatmentInfo
        With RetObj
            .Movedate = Movedate
            .Movetext = Movetext
            .Expense = Expense
            .Valuein = Valuein
            .Lc = Lc
            .Flag = Flag
        End With
        Return RetObj

    End Function
#Region "Column Names"
    ''' <summary>
    ''' NoColumnName is a marker for a criterion that has no column. GetColumnName turns it into an
    ''' empty string.
    ''' </summary>
    Enum EnumColumns

        Movedate
        Movetext
        Expense
        Valuein
        Lc
        Flag
        NoColumnName
    End Enum
    ''' <summary>
    ''' Each named member maps to a column of the same name. An integer that is not a member falls
    ''' to Case Else and gives its number as text, for example 9 gives "9".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Expense
                Return "Expense"
            Case EnumColumns.Valuein
                Return "Valuein"
            Case EnumColumns.Lc
                Return "Lc"
            Case EnumColumns.Flag
                Return "Flag"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function
#End Region
    Enum EnumDeleteView_LCs_DetailedStatment
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Builds " order by [Col] desc,[Col2]" from the sort list, or an empty string when there is
    ''' none. Example: {Movedate descending, Lc} gives " order by [Movedate] desc,[Lc]".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    ' Brackets are added around the name here, so a NoColumnName entry would
                    ' produce an empty [] name.
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc = True, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            ' With sort columns, newid() is added as the last key, so it only shuffles rows that
            ' tie. With no sort columns it becomes the only ordering and gives a random row order.
            If RandomResults Then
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
    ''' Turns each criterion into SQL text in list order: connector, optional "(", column,
    ''' operation, value, optional ")". Parameter values are added to PList. The result is added
    ''' straight after "where 0 = 0", so the caller must give each criterion the right connector and
    ''' balance the brackets across the list.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Str As New StringBuilder
        If Not IsNothing(Filters) Then
            With Str
                Dim WriteCriteria As Boolean = True
                For Each cr As Criteria In Filters
                    WriteCriteria = True
                    ' A RangeValues criterion whose range is disabled is left out entirely, with
                    ' its connector and brackets, so a bracket on it leaves the rest unbalanced.
                    If cr.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(cr.KeyValue) Then
                        WriteCriteria = CType(cr.KeyValue, RangeInfo).Enable
                    End If
                    If WriteCriteria Then
                        ' Empty_ writes no connector, for a criterion that follows an opening
                        ' bracket or stands first.
                        Select Case cr.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case cr.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        ' For Contains the operation comes before the column as a function call,
                        ' giving the form operation(column, value).
                        Select Case cr.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(cr.Operation)).Append("(")
                        End Select

                        ' A criterion with NoColumnName writes no column, so it can carry only a
                        ' bracket or a value.
                        If cr.ColName <> EnumColumns.NoColumnName Then .Append(GetColumnName(cr.ColName))

                        ' NO_Operation writes nothing between the column and the value, and
                        ' Contains already wrote its operation above.
                        Select Case cr.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(cr.Operation))
                        End Select


                        Select Case cr.DataType
                            Case EnumDataType.Txt
                                ' Only a Contains value goes through GetSearchQuery, which joins
                                ' its words with And/Or/near before it becomes a parameter.
                                Select Case cr.Operation
                                    Case EnumOperation.Contains
                                        ' The parameter is named by AddFilterParameter and numbered by
                                        ' its place in PList, so a query can hold several Txt
                                        ' criteria on one column.
                                        .Append(AddFilterParameter(PList, GetSearchQuery(cr.KeyValue.ToString, cr.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, cr.KeyValue.ToString))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The integer list is written into the SQL text by
                                ' GetSerialsStrFromList, not as a parameter.
                                .Append(GetSerialsStrFromList(cr.KeyValue))
                            Case EnumDataType.Int
                                ' An Int value is written into the text as a number. CInt raises
                                ' an error if the value does not convert.
                                .Append(CInt(cr.KeyValue))
                            ' Two parameters are added in order, so a range is written as "@pN And
                            ' @pN+1" and is meant to follow a between operation.
                            Case EnumDataType.RangeValues
                                If WriteCriteria Then
                                    Dim RInfo As RangeInfo = cr.KeyValue
                                    Dim FromName As String = AddFilterParameter(PList, CObj(RInfo.FromValue))
                                    Dim ToName As String = AddFilterParameter(PList, CObj(RInfo.ToValue))
                                    Str.Append(FromName).Append(" And ").Append(ToName)
                                    RInfo = Nothing
                                End If
                            ' No_DATA writes no value, leaving only the column and operation text.
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type is passed as one parameter holding the value
                                ' as it is.
                                .Append(AddFilterParameter(PList, cr.KeyValue))
                        End Select


                        ' Closes the function call opened for Contains before any bracket from
                        ' Position is closed.
                        Select Case cr.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case cr.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If
                Next
            End With
        End If
        Return Str.ToString

    End Function

    Private Function AddFilterParameter(ByVal PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim Name As String = "@p" & PList.Count
        If IsNothing(Value) Then
            PList.Add(New SqlParameter(Name, DBNull.Value))
        Else
            PList.Add(New SqlParameter(Name, Value))
        End If
        Return Name
    End Function

    ''' <summary>
    ''' Splits the text on spaces and joins the words with And or Or by ContainsType, but joins the
    ''' words inside a quoted phrase with near. Example with And_: gold "red box" silver gives gold
    ''' And "red near box" And silver. With Empty_ no connector is written, so the words are run
    ''' together with nothing between them.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Result As New StringBuilder
        ' The empty tokens that consecutive spaces would give are dropped, so each word gets one
        ' connector.
        Dim SplitedText() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Counter As Integer = 0
        ' True while reading words between an opening and a closing quote, so connectors between
        ' those words become near.
        Dim IsPhrase As Boolean = False
        With Result
            While Counter < SplitedText.Length
                If Counter <> 0 Then
                    If IsPhrase Then
                        ' A token that is only a quote mark gets no near before or after it, so a
                        ' spaced quote does not produce a connector next to the quote.
                        If Not SplitedText(Counter - 1) = """" And Not SplitedText(Counter) = """" Then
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
                ' A token with an odd number of quotes flips the phrase state, so a single word
                ' wrapped in quotes leaves it as it was.
                If (SplitedText(Counter).Length - SplitedText(Counter).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsPhrase Then
                        IsPhrase = False
                    Else
                        IsPhrase = True
                    End If
                End If
                ' Each token is added as it stands, quotes included, after its connector.
                Result.Append(SplitedText(Counter))
                Counter = Counter + 1
            End While
        End With
        Return Result.ToString
    End Function


    ''' <summary>
    ''' Removes the listed words, single digits, and single letters, matched as whole
    ''' words without regard to case, then collapses spaces. Example: "The price of gold" gives
    ''' "price gold"; "form" stays because only whole words match.
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Dim Noise As String = "\s?\b(?:" & _
                            "about|1|" & _
                            "after|2|" & _
                            "all|also|3|" & _
                            "an|4|" & _
                            "and|5|" & _
                            "another|6|" & _
                            "any|7|" & _
                            "are|8|" & _
                            "as|9|" & _
                            "at|0|" & _
                            "be|$|" & _
                            "because|" & _
                            "been|" & _
                            "before|" & _
                            "being|" & _
                            "between|" & _
                            "both|" & _
                            "but|" & _
                            "by|" & _
                            "came|" & _
                            "can|" & _
                            "come|" & _
                            "could|" & _
                            "did|" & _
                            "do|" & _
                            "does|" & _
                            "each|" & _
                            "else|" & _
                            "for|" & _
                            "from|" & _
                            "get|" & _
                            "got|" & _
                            "has|" & _
                            "had|" & _
                            "he|" & _
                            "have|" & _
                            "her|" & _
                            "here|" & _
                            "him|" & _
                            "himself|" & _
                            "his|" & _
                            "how|" & _
                            "if|" & _
                            "in|" & _
                            "into|" & _
                            "is|" & _
                            "it|" & _
                            "its|" & _
                            "just|" & _
                            "like|" & _
                            "make|" & _
                            "many|" & _
                            "me|" & _
                            "might|" & _
                            "more|" & _
                            "most|" & _
                            "much|" & _
                            "must|" & _
                            "my|" & _
                            "never|" & _
                            "no|" & _
                            "now|" & _
                            "of|" & _
                            "on|" & _
                            "only|" & _
                            "or|" & _
                            "other|" & _
                            "our|" & _
                            "out|" & _
                            "over|" & _
                            "re|" & _
                            "said|" & _
                            "same|" & _
                            "see|" & _
                            "should|" & _
                            "since|" & _
                            "so|" & _
                            "some|" & _
                            "still|" & _
                            "such|" & _
                            "take|" & _
                            "than|" & _
                            "that|" & _
                            "the|" & _
                            "their|" & _
                            "them|" & _
                            "then|" & _
                            "there|" & _
                            "these|they|" & _
                            "this|" & _
                            "those|" & _
                            "through|" & _
                            "to|" & _
                            "too|" & _
                            "under|" & _
                            "up|" & _
                            "use|" & _
                            "very|" & _
                            "want|" & _
                            "was|" & _
                            "way|" & _
                            "we|" & _
                            "well|" & _
                            "were|" & _
                            "what|" & _
                            "when|" & _
                            "where|" & _
                            "which|" & _
                            "while|" & _
                            "who|" & _
                            "will|" & _
                            "with|" & _
                            "would|" & _
                            "you|" & _
                            "your|" & _
                            "a|" & _
                            "b|" & _
                            "c|" & _
                            "d|" & _
                            "e|" & _
                            "f|" & _
                            "g|" & _
                            "h|" & _
                            "i|" & _
                            "j|" & _
                            "k|" & _
                            "l|" & _
                            "m|" & _
                            "n|" & _
                            "o|" & _
                            "p|" & _
                            "q|" & _
                            "r|" & _
                            "s|" & _
                            "t|" & _
                            "u|" & _
                            "v|" & _
                            "w|" & _
                            "x|" & _
                            "y|" & _
                            "z" & _
                            ")\b\s?"

        ' IgnoreCase makes "The" and "the" match alike.
        Dim result As String = Regex.Replace(s, Noise, " ", RegexOptions.IgnoreCase)
        ' Merges the runs of spaces left by each replacement into single spaces. The Trim below
        ' removes the ones at the ends.
        result = Regex.Replace(result, "\s+", " ")
        Return result.Trim
    End Function

    ''' <summary>
    ''' One filter term for Getfilters. KeyValue must match DataType: text for Txt, a RangeInfo for
    ''' RangeValues, an integer for Int, and a list for ListOfInteger.
    ''' </summary>
    Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' KeyValue starts as a plain object rather than Nothing, so ToString and the IsNothing
        ''' checks see a value even when none was set.
        ''' </summary>
        Public KeyValue As New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every enum field at its zero member, so the caller should set each one before the
        ''' criterion is used.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' By default a criterion joins with And, has no brackets, and joins Contains words with
        ''' And.
        ''' </summary>
        Public Sub New(ByVal [Column] As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = [Column]
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY key for GetSortQuery, ascending unless IsDesc is set.
    ''' </summary>
    Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

End Class
