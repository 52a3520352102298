' Builds and runs read-only SQL queries against [GuardsView] and turns the rows into
' GuardsViewInfo objects. Callers pass the EnumColumns to select and a list of Criteria, plus
' optional sort columns, group by, a top count and RangeInfo paging. GetDataTable builds the
' statement with GetColumnName, Getfilters and GetSortQuery, and AddFilterParameter turns filter
' values into @f_N parameters in a list that the command takes over. With paging, the select is
' wrapped in a CTE numbered by Row_number, and a second count statement is appended, so the
' DataSet holds tables d0 and d1. GetListDataObj calls GetDataTable and copies table 0 into
' objects, reading only the columns it asked for.
Imports System.Text
Imports System.Text.RegularExpressions
Imports SoftexDAO
Imports System.Data.SqlClient


Public Class GuardsView_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Set to Nothing by Dispose.
    ''' </summary>
    Private DataObj As GuardsViewInfo = Nothing


    ''' <summary>
    ''' Both values go straight to the base constructor. Each query later opens its own connection
    ''' from ConStr unless the caller passes a transaction.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
End Class
#Region "data classes"
Partial Public Class GuardsView_DAO
    ''' <summary>
    ''' One GuardsView row. String fields start as "", so a column that was not selected or came
    ''' back null reads as "" rather than Nothing. Numbers stay 0 and Servernow stays at the Date
    ''' default.
    ''' </summary>
    Public Class GuardsViewInfo
        Public Movedate As Integer
        Public Serial As Integer
        Public Gtype As Integer
        Public Code As Integer
        Public Movecode As Integer
        Public Sidecode As Integer
        Public Sidename As String = ""
        Public Movename As String = ""
        Public Amount As Decimal
        Public Qty As Integer
        Public Safe As Integer
        Public Movetext As String = ""
        Public Safename As String = ""
        Public Cc As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Activity As Integer
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Remarks As String = ""
    End Class
    ''' <summary>
    ''' One filter condition. Getfilters renders the conditions in list order, and the type KeyValue
    ''' must hold depends on DataType: a RangeInfo for RangeValues, something convertible to Integer
    ''' for Int, and a value whose ToString is the text for Txt.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Assigning Nothing to an enum field gives its zero member, so the parameterless
        ''' constructor leaves each of these at whichever member has value 0.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only when Operation is Contains and DataType is Txt, where it is passed to
        ''' GetSearchQuery to join the search words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' By default a condition is joined with And, has no brackets, and joins Contains words
        ''' with And. The query starts with "where 0 = 0", so an Or on the first condition gives "0
        ''' = 0 or ...", which matches every row.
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
    ''' GetSortQuery renders each entry as [Name], adding " desc" when IsDesc is set, in list order.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' GetColumnName maps each member to its column name. NoColumnName maps to "", and Getfilters
    ''' writes no column for it, so a Criteria can carry only brackets, a connector or a value.
    ''' </summary>
    Public Enum EnumColumns
        Movedate
        Serial
        Gtype
        Code
        Movecode
        Sidecode
        Sidename
        Movename
        Amount
        Qty
        Safe
        Movetext
        Safename
        Cc
        Scode
        Servernow
        Activity
        Coin
        Coinrate
        Remarks
        NoColumnName
    End Enum

    Public Enum EnumDeleteGuardsView
        Error_
        Success
    End Enum
End Class
#End Region
#Region "Class Get Section"
Partial Public Class GuardsView_DAO

    ''' <summary>
    ''' Without paging this builds "select [top N] cols From [GuardsView] where 0 = 0 filters [Group
    ''' by] [order by]". Paging is on only when RowNumber is given and Enable is set. If a
    ''' transaction is given, it supplies the connection, and failures are rethrown. Otherwise
    ''' failures are only logged, and the DataSet comes back empty or partly filled.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim Str As New StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        Dim UseSelctionNum As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then UseSelctionNum = True
        End If

        With Str
            If UseSelctionNum = True Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In paged mode, top is applied later on the outer select, after the row-number
                ' window.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            For Each col As EnumColumns In Cols
                ' Each column is followed by a comma. In paged mode that comma leads into
                ' Row_number. Otherwise it is cut off after the loop, so Cols should hold at least
                ' one entry.
                .Append(GetColumnName(col)).Append(",")
            Next
            If UseSelctionNum = True Then
                .Append("Row_number() over ( order by ")
                Dim RowNumOK As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ". Cutting that
                        ' prefix leaves the bare column list for the OVER clause. In paged mode
                        ' RandomResults takes effect only when sort columns are given.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        RowNumOK = False
                    End If
                Else
                    RowNumOK = False
                End If
                ' Without sort columns the row number is ordered by serial. EnumColumns contains
                ' Serial, so this by-name, case-insensitive lookup finds it. The first-column
                ' fallback below is reached only when a group by leaves serial out.
                If RowNumOK = False Then

                    Dim indx As Integer
                    Dim EnumColNames As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For indx = 0 To EnumColNames.Length - 1
                        If EnumColNames(indx).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            RowNumOK = True
                            Exit For
                        End If
                    Next
                    ' For example, GroupBy {Code} with Cols {Code, Amount} numbers the rows by
                    ' Code.
                    If RowNumOK = False Then
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If
                ' The outer between filter and the final order by refer to this alias.
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If

            ' The always-true 0 = 0 lets every filter fragment start with " and " or " or "
            ' without special handling for the first one.
            .Append(" From [GuardsView] where 0 = 0 ")
            .Append(Getfilters(Filters, PList))
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each GByCol As EnumColumns In GroupBy
                    .Append(GetColumnName(GByCol)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' In unpaged mode the sort goes at the end. In paged mode the sort was already used
            ' inside OVER, and the outer select orders by RowNumber instead.
            If UseSelctionNum = False Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Takes a copy of everything so far, from "with tbl as (" through ")select ", so
                ' the count statement below can reuse the same CTE with its filters and
                ' parameters.
                Dim firstSelectAtEnd As String = .ToString()
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both bounds are inclusive and written as literal integers. For example,
                    ' FromValue 11 and ToValue 20 with top 5 return rows 11 to 15.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Adds a second statement, "with tbl as (...)select count(*) as RowsCount from
                ' tbl". It counts every filtered row before the window and top, and it fills the
                ' second DataSet table.
                .Append(";").Append(firstSelectAtEnd).Append(" count(*) as RowsCount from tbl")
                firstSelectAtEnd = Nothing
            End If
        End With

        Dim ds As New DataSet("D")
        Dim CN As SqlClient.SqlConnection = Nothing
        ' A command on a connection with a pending transaction must have that transaction
        ' assigned, which is why it is set on cmd below.
        If IsNothing(DBTrans) Then
            CN = New SqlClient.SqlConnection(ConStr)
        Else
            CN = DBTrans.Connection
        End If

        Using cmd As New SqlClient.SqlCommand(Str.ToString, CN)
            Str = Nothing

            ' The parameters were collected while the filters were built. Their @f_N names match
            ' the placeholders already in the text.
            If PList.Count > 0 Then
                For Each p As SqlClient.SqlParameter In PList
                    cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using Dad As New SqlClient.SqlDataAdapter(cmd)


                Try
                    ' Fill opens a closed connection and closes it again afterwards. Each result
                    ' set becomes its own table, renamed d0 and d1 in order.
                    Dad.Fill(ds)
                    For indx As Integer = 0 To ds.Tables.Count - 1
                        ds.Tables(indx).TableName = "d" & indx
                    Next
                Catch ex As Exception
                    LogError(ex, " ::GuardsView.GetDataTable")
                    ' Inside a transaction the failure is wrapped with the full exception text and
                    ' thrown on. Without one it is only logged.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using

        Return ds
    End Function

    ''' <summary>
    ''' Calls GetDataTable without RandomResults or a transaction and reads Tables(0) only. Returns
    ''' Nothing on any error. That includes a query failure GetDataTable swallowed, since the empty
    ''' DataSet then has no table 0.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of GuardsViewInfo)
        Dim ReturnedList As New List(Of GuardsViewInfo)
        Try
            Dim dsResults As DataSet = GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, GroupBy:=GroupBy)
            For Each row As DataRow In dsResults.Tables(0).Rows
                Dim DOBJ As New GuardsViewInfo()
                ' Only the requested columns are read, and the rest keep their defaults. The
                ' lookup works because the select used the same GetColumnName text. A CType that
                ' cannot convert throws and sends the whole result to Nothing.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Movedate :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Movedate = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Serial :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Serial = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Gtype :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Gtype = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Code :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Code = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Movecode :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Movecode = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Sidecode :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Sidecode = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Sidename :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Sidename = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Movename :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Movename = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Amount :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Amount = CType(row(GetColumnName(col)), Decimal)
                        Case EnumColumns.Qty :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Qty = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Safe :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Safe = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Movetext :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Movetext = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Safename :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Safename = CType(row(GetColumnName(col)), String)
                        Case EnumColumns.Cc :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Cc = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Scode :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Scode = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Servernow :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Servernow = CType(row(GetColumnName(col)), Date)
                        Case EnumColumns.Activity :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Activity = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Coin :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Coin = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Coinrate :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Coinrate = CType(row(GetColumnName(col)), Decimal)
                        Case EnumColumns.Remarks :
                            If Not IsDBNull(row(GetColumnName(col))) Then DOBJ.Remarks = CType(row(GetColumnName(col)), String)
                    End Select
                Next
                ReturnedList.Add(DOBJ)
            Next
        Catch ex As Exception
            LogError(ex, " :: GuardsView.GetListDataObj")
            ReturnedList = Nothing
        End Try
        Return ReturnedList
    End Function

    ''' <summary>
    ''' Builds a GuardsViewInfo from the twenty values in field order, with no database access.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal Serial As Integer, ByVal Gtype As Integer, ByVal Code As Integer, ByVal Movecode As Integer, ByVal Sidecode As Integer, ByVal Sidename As String, ByVal Movename As String, ByVal Amount As Decimal, ByVal Qty As Integer, ByVal Safe As Integer, ByVal Movetext As String, ByVal Safename As String, ByVal Cc As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Activity As Integer, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Remarks As String) As GuardsViewInfo
        Dim Obj As New GuardsViewInfo
        With Obj
            .Movedate = Movedate
            .Serial = Serial
            .Gtype = Gtype
            .Code = Code
            .Movecode = Movecode
            .Sidecode = Sidecode
            .Sidename = Sidename
            .Movename = Movename
            .Amount = Amount
            .Qty = Qty
            .Safe = Safe
            .Movetext = Movetext
            .Safename = Safename
            .Cc = Cc
            .Scode = Scode
            .Servernow = Servernow
            .Activity = Activity
            .Coin = Coin
            .Coinrate = Coinrate
            .Remarks = Remarks
        End With
        Return Obj
    End Function


#Region "Private Functions"
    ''' <summary>
    ''' Case Else returns the enum's own name, which covers integer values cast to EnumColumns that
    ''' match no member here.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Gtype : Return "Gtype"
            Case EnumColumns.Code : Return "Code"
            Case EnumColumns.Movecode : Return "Movecode"
            Case EnumColumns.Sidecode : Return "Sidecode"
            Case EnumColumns.Sidename : Return "Sidename"
            Case EnumColumns.Movename : Return "Movename"
            Case EnumColumns.Amount : Return "Amount"
            Case EnumColumns.Qty : Return "Qty"
            Case EnumColumns.Safe : Return "Safe"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Safename : Return "Safename"
            Case EnumColumns.Cc : Return "Cc"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Activity : Return "Activity"
            Case EnumColumns.Coin : Return "Coin"
            Case EnumColumns.Coinrate : Return "Coinrate"
            Case EnumColumns.Remarks : Return "Remarks"
            Case EnumColumns.NoColumnName : Return ""
            Case Else : Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' For example, [{Amount, desc}, {Serial}] with RandomResults gives " order by [Amount]
    ''' desc,[Serial],newid()". RandomResults alone gives " order by newid() ", and an empty or
    ''' Nothing list without it gives "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each sortCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(sortCol.Column)).Append("]").Append(IIf(sortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults = True Then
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
    ''' Each condition is written as connector, an optional "(", then column, operator and value,
    ''' then an optional ")". Contains takes the function form "op(column, value)" instead. For
    ''' example, Criteria(Code, Int, 5, op) gives " and Code" followed by GetOperation(op) and "5".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim Str As New StringBuilder
        If Not IsNothing(Filters) Then
            With Str
                Dim valueIsSet As Boolean = True
                For Each CR As Criteria In Filters
                    valueIsSet = True
                    ' A RangeValues condition whose RangeInfo has Enable off is skipped whole,
                    ' including its connector and brackets. Brackets opened or closed on such a
                    ' condition are lost too.
                    If CR.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(CR.KeyValue) Then
                        valueIsSet = DirectCast(CR.KeyValue, RangeInfo).Enable
                    End If
                    If valueIsSet Then
                        Select Case CR.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            ' Empty_ writes no connector, so the previous text must already end in
                            ' an operator or bracket.
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case CR.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case CR.Operation
                            ' Writes the operator text, then "(", so the column and search value
                            ' that follow become its two arguments.
                            Case EnumOperation.Contains : .Append(GetOperation(CR.Operation)).Append("(")
                        End Select
                        Select Case CR.ColName
                            Case Is <> EnumColumns.NoColumnName
                                .Append(GetColumnName(CR.ColName))
                        End Select
                        Select Case CR.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            ' NO_Operation writes no operator, leaving the column and value side
                            ' by side.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(CR.Operation))
                        End Select
                        Select Case CR.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter from AddFilterParameter, numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Select Case CR.Operation
                                    Case EnumOperation.Contains
                                        .Append(AddFilterParameter(PList, GetSearchQuery(CR.KeyValue.ToString, CR.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, CR.KeyValue.ToString))
                                End Select
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CR.KeyValue))
                            Case EnumDataType.Int
                                ' Written into the SQL as literal text, not as a parameter. CType
                                ' throws if KeyValue is not numeric.
                                .Append(CType(CR.KeyValue, Integer))
                            ' Adds two parameters joined by And, for example "@f_0 And @f_1". The
                            ' operator written before them must be one that takes a pair of
                            ' values.
                            Case EnumDataType.RangeValues : If valueIsSet Then
                                    With DirectCast(CR.KeyValue, RangeInfo)
                                        Str.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            ' No_DATA writes no value, for conditions whose operator needs none.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type becomes a single parameter holding KeyValue
                                ' as it is, so the parameter's SQL type follows the .NET type of
                                ' the value.
                                .Append(AddFilterParameter(PList, CR.KeyValue))
                        End Select

                        Select Case CR.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select

                        Select Case CR.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return Str.ToString
    End Function
    ''' <summary>
    ''' The list must be the one used for the whole query, or two parameters could get the same
    ''' name. A Nothing value is sent as DBNull.
    ''' </summary>
    Private Function AddFilterParameter(ByVal PList As List(Of SqlClient.SqlParameter), ByVal Value As Object) As String
        Dim p As New SqlClient.SqlParameter()
        p.ParameterName = "@f_" & PList.Count
        p.Value = If(Value Is Nothing, CObj(DBNull.Value), Value)
        PList.Add(p)
        Return p.ParameterName
    End Function
    ''' <summary>
    ''' Turns a search string into the second argument of a Contains call. Words are split on
    ''' spaces and joined by And or Or according to ContainsType. Words inside a double-quoted
    ''' phrase are joined by near. For example, "red car" blue with And gives "red near car" And
    ''' blue. Any other ContainsType joins words with nothing between them.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Query As New StringBuilder
        ' Splits on spaces only, so runs of spaces collapse, and an empty or all-space string
        ' gives "".
        Dim Words As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim indx As Integer = 0
        Dim isOpen As Boolean = False
        With Query
            Do While indx < Words.Length
                ' Inside a phrase, near is left out next to a token that is a lone double quote.
                If indx <> 0 Then
                    If isOpen Then
                        If Not Words(indx - 1) = """" And Not Words(indx) = """" Then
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

                ' A token with an odd number of quote characters toggles the phrase state. The
                ' toggle comes after the connector is written, so the closing word of a phrase
                ' still gets near before it, and the word after the phrase gets And or Or.
                If (Words(indx).Length - Words(indx).Replace("""", "").Length) Mod 2 = 1 Then
                    If isOpen Then
                        isOpen = False
                    Else
                        isOpen = True
                    End If
                End If
                Query.Append(Words(indx))
                indx += 1
            Loop
        End With
        Return Query.ToString
    End Function
#Region "Not Used"
    ''' <summary>
    ''' Removes each listed word, digit or single letter, with up to one space on each side,
    ''' ignoring case. It then collapses whitespace and trims. For example, "The red car" becomes
    ''' "red car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        Dim result As String

        result = Regex.Replace(s, pattern, " ", RegexOptions.IgnoreCase)
        result = Regex.Replace(result, "\s+", " ")
        Return result.Trim()
    End Function
#End Region

#End Region

#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Keeps Dispose(Boolean) from clearing state twice.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls
    ''' <summary>
    ''' Clears the DataObj reference once. The disposing flag is not examined.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
