' Reads rows from the GuardChecksView database view through SQL text built at run time. Callers
' describe a query with lists of EnumColumns, Criteria and SortColumn objects. GetDataTable turns
' these into a select statement and fills a DataSet: GetColumnName names each column, Getfilters
' adds parameterised where terms and GetSortQuery adds the order by. GetListDataObj runs that
' query and copies each row into a GuardChecksViewInfo. The two check lookups at the end are fixed
' queries, one built on that same path and one run as a direct scalar command. Errors are logged
' with LogError and become an empty or Nothing result or a fallback number, and GetDataTable
' rethrows only when it was given a transaction.
Imports System.Text
Imports MC_Shared.Data
Imports System.Data
Imports System.Data.SqlClient
Public Class GuardChecksView_DAO
    Inherits SoftexDAO
    Implements IDisposable

    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

#Region "Get"
    ''' <summary>
    ''' Returns a DataSet whose first table, d0, holds the selected rows. With an enabled RowNumber
    ''' range the query becomes a CTE named tbl that numbers its rows. The outer select then keeps
    ''' only rows whose RowNumber lies between FromValue and ToValue inclusive, and a second
    ''' statement repeats the CTE to count every matching row into table d1 as RowsCount. Without
    ''' paging, a ResultsCount above zero becomes a top clause. Cols must hold at least one column.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim strCmd As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim withRowNumber As Boolean = False
        ' A RowNumber of Nothing, or one with Enable False, gives a plain select; paging is
        ' decided once here and steers every later branch.
        If IsNothing(RowNumber) = False AndAlso RowNumber.Enable = True Then withRowNumber = True

        With strCmd
            If withRowNumber = True Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Top is placed here only in the plain query; in the paged query it is applied to
                ' the outer select at the end, after the row range.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            For Each Col In Cols
                ' Each column is followed by a comma; the paged branch keeps the last one because
                ' Row_number follows it, and the plain branch removes it below.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If withRowNumber = True Then
                .Append("Row_number() over ( order by ")
                Dim IsOrderBy As Boolean = True
                If IsNothing(SortColumns) = False AndAlso SortColumns.Count > 0 Then
                    ' GetSortQuery returns text starting with " order by ", which is cut off so
                    ' the same sort, plus newid() when RandomResults is set, fills the over
                    ' clause. Example: a descending Paydate sort yields "[Paydate] desc".
                    .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    IsOrderBy = False
                End If
                If IsOrderBy = False Then
                    ' Without sort columns the numbering still needs an order: a column named
                    ' serial, in any case, is used if EnumColumns has one, else the first selected
                    ' column. With EnumColumns as declared no name equals serial, since
                    ' CheckSerial is compared whole, so Cols(0) is used.
                    Dim colNames() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To colNames.Length - 1
                        If colNames(i).ToLower = "serial" Then
                            .Append("serial") : IsOrderBy = True : Exit For
                        End If
                    Next
                    If IsOrderBy = False Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma after the last column in the plain query.
                .Remove(.Length - 1, 1)
            End If

            ' The always-true 0 = 0 lets filter terms begin with their own and or or connector.
            .Append(" From [GuardChecksView] where 0 = 0 ")
            .Append(Getfilters(Filters, PList))

            ' Group by lists the columns unbracketed, as the select list does, so with grouping
            ' every selected column must be grouped or aggregated for SQL Server to accept the
            ' statement.
            If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If withRowNumber = False Then
                ' GetSortQuery returns an empty string when there are no sort columns and
                ' RandomResults is False, leaving the plain query unordered.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' s captures the whole CTE up to ")select " before the outer select is added, so
                ' the count statement appended below reuses the same filters and parameter names,
                ' which are supplied once on the command.
                Dim s As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable = True Then
                    ' Bounds are inclusive and written into the SQL text as Integers. Example:
                    ' FromValue 11 and ToValue 20 return the second page of ten rows, numbered 11
                    ' to 20.
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If
                .Append(" order by RowNumber")
                ' The batch then yields two result sets, the page and the total count, which Fill
                ' loads as two tables.
                .Append(";").Append(s) : .Append(" count(*) as RowsCount from tbl") : s = Nothing
            End If

        End With

        Dim DT As New DataSet("D")
        Dim _Con As SqlConnection = Nothing
        ' Inside a transaction the command must run on the transaction's own connection; otherwise
        ' a new connection is created, and SqlDataAdapter.Fill opens it for the call and closes it
        ' again.
        If IsNothing(DBTrans) = True Then _Con = New SqlConnection(ConStr) Else _Con = DBTrans.Connection
        Using _Cmd As New SqlCommand(strCmd.ToString, _Con)
            strCmd = Nothing
            If PList.Count > 0 Then
                For Each Para In PList
                    ' Parameters built by Getfilters are attached here; the SQL text refers to
                    ' them as @ plus the column name plus a running number.
                    _Cmd.Parameters.Add(Para)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then _Cmd.Transaction = DBTrans
            Using _Adp As New SqlDataAdapter(_Cmd)
                Try
                    _Adp.Fill(DT)
                    ' Tables are renamed d0, d1 and so on in result order, so callers find the
                    ' rows in d0 and, for a paged query, the count in d1.
                    For i = 0 To DT.Tables.Count - 1 : DT.Tables(i).TableName = "d" & i : Next
                Catch ex As Exception
                    LogError(ex, " ::GuardChecksView.GetDataTable")
                    ' Without a transaction the error is only logged and the DataSet is returned
                    ' with whatever Fill loaded, possibly no tables. With one, it is rethrown as a
                    ' new Exception carrying the full error text, so the failure reaches the code
                    ' that owns the transaction.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return DT
    End Function

    ''' <summary>
    ''' Runs GetDataTable with no random order and no transaction, and maps each row of table d0 to
    ''' a GuardChecksViewInfo. Only columns in Cols are read, so other fields keep their defaults of
    ''' 0 or an empty string, and a DBNull value also leaves the default. On any error the error is
    ''' logged and Nothing is returned instead of a partial list. This includes a failed query whose
    ''' DataSet has no table to index.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of GuardChecksViewInfo)
        Dim OutList As New List(Of GuardChecksViewInfo)
        Dim Obj As GuardChecksViewInfo
        Try
            For Each R As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Obj = New GuardChecksViewInfo

                For Each CN In Cols
                    Select Case CN
                        ' Values are read by column name and converted with CInt, CStr or CDec; a
                        ' value these conversions reject, such as one outside the Integer range,
                        ' throws and sends the whole call to the catch.
                        Case EnumColumns.Movedate : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Movedate = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.CheckSerial : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.CheckSerial = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Guard : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Guard = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Gtype : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Gtype = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Code : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Code = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Movecode : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Movecode = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Sidecode : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Sidecode = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Sidename : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Sidename = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Paydate : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Paydate = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Amount : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Amount = CDec(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Person : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Person = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Bankname : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Bankname = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Status : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Status = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Closetext : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Closetext = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Closedate : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Closedate = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Bank : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Bank = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Safe : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Safe = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Manualno : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Manualno = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Checktype : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Checktype = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Rejected : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Rejected = CInt(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Movetext : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Movetext = CStr(R.Item(GetColumnName(CN)))
                        Case EnumColumns.Movename : If IsDBNull(R.Item(GetColumnName(CN))) = False Then Obj.Movename = CStr(R.Item(GetColumnName(CN)))
                    End Select
                Next
                OutList.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: GuardChecksView.GetListDataObj")
            OutList = Nothing
        End Try
        Return OutList
    End Function

    ''' <summary>
    ''' Builds a GuardChecksViewInfo straight from its arguments without touching the database.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal CheckSerial As Integer, ByVal Guard As Integer, ByVal Gtype As Integer, ByVal Code As Integer, ByVal Movecode As Integer, ByVal Sidecode As Integer, ByVal Sidename As String, ByVal Paydate As Integer, ByVal Amount As Decimal, ByVal Person As String, ByVal Bankname As String, ByVal Status As Integer, ByVal Closetext As String, ByVal Closedate As Integer, ByVal Bank As Integer, ByVal Safe As Integer, ByVal Manualno As String, ByVal Checktype As Integer, ByVal Rejected As Integer, ByVal Movetext As String, ByVal Movename As String) As GuardChecksViewInfo
        Dim Obj As New GuardChecksViewInfo
        With Obj
            .Movedate = Movedate
            .CheckSerial = CheckSerial
            .Guard = Guard
            .Gtype = Gtype
            .Code = Code
            .Movecode = Movecode
            .Sidecode = Sidecode
            .Sidename = Sidename
            .Paydate = Paydate
            .Amount = Amount
            .Person = Person
            .Bankname = Bankname
            .Status = Status
            .Closetext = Closetext
            .Closedate = Closedate
            .Bank = Bank
            .Safe = Safe
            .Manualno = Manualno
            .Checktype = Checktype
            .Rejected = Rejected
            .Movetext = Movetext
            .Movename = Movename
        End With
        Return Obj
    End Function

    ''' <summary>
    ''' The returned names are written into SQL and used to look up DataRow columns, so each must
    ''' equal a column of GuardChecksView. NoColumnName maps to an empty string, and any other value
    ''' falls back to its enum name.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.CheckSerial : Return "CheckSerial"
            Case EnumColumns.Guard : Return "Guard"
            Case EnumColumns.Gtype : Return "Gtype"
            Case EnumColumns.Code : Return "Code"
            Case EnumColumns.Movecode : Return "Movecode"
            Case EnumColumns.Sidecode : Return "Sidecode"
            Case EnumColumns.Sidename : Return "Sidename"
            Case EnumColumns.Paydate : Return "Paydate"
            Case EnumColumns.Amount : Return "Amount"
            Case EnumColumns.Person : Return "Person"
            Case EnumColumns.Bankname : Return "Bankname"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Closetext : Return "Closetext"
            Case EnumColumns.Closedate : Return "Closedate"
            Case EnumColumns.Bank : Return "Bank"
            Case EnumColumns.Safe : Return "Safe"
            Case EnumColumns.Manualno : Return "Manualno"
            Case EnumColumns.Checktype : Return "Checktype"
            Case EnumColumns.Rejected : Return "Rejected"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Movename : Return "Movename"
            Case EnumColumns.NoColumnName : Return ""
            Case Else : Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Example: Paydate descending then Amount, with RandomResults, gives " order by [Paydate]
    ''' desc,[Amount],newid()". RandomResults alone gives " order by newid() ", and no columns with
    ''' RandomResults False gives an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim strCmd As New StringBuilder
        With strCmd
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SC In SortCols
                    .Append("[").Append(GetColumnName(SC.Column)).Append("]").Append(IIf(SC.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults = True Then
                If strCmd.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return strCmd.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim strCmd As New StringBuilder
        If IsNothing(Filters) = False Then
            With strCmd
                Dim _pass As Boolean = True
                For Each C In Filters
                    _pass = True
                    If C.DataType = EnumDataType.RangeValues AndAlso IsNothing(C.KeyValue) = False Then
                        ' A range criterion whose RangeInfo is not enabled is skipped whole,
                        ' including its connector and any bracket it carries.
                        _pass = CType(C.KeyValue, RangeInfo).Enable
                    End If
                    If _pass = True Then
                        Select Case C.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            ' Empty_ writes no connector, as needed for a term right after an
                            ' opening bracket or at the start of the text.
                            Case EnumCondition_And_Or.Empty_ :
                        End Select
                        Select Case C.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case C.Operation
                            ' Contains is written as a call, the operator text followed by the
                            ' column and value as two arguments, for example "(Sidename,
                            ' @Sidename0)" after GetOperation's text.
                            Case EnumOperation.Contains : .Append(GetOperation(C.Operation)).Append("(")
                        End Select
                        Select Case C.ColName
                            ' NoColumnName writes no column, leaving only connector, brackets,
                            ' operator and value.
                            Case EnumColumns.NoColumnName :
                            Case Else : .Append(GetColumnName(C.ColName))
                        End Select
                        Select Case C.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            ' NO_Operation writes no operator text, so the value follows the
                            ' column directly.
                            Case EnumOperation.NO_Operation :
                            Case Else : .Append(GetOperation(C.Operation))
                        End Select
                        Select Case C.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(C.ColName) & PList.Count
                                Select Case C.Operation
                                    ' For Contains, GetSearchQuery rewrites the raw search text,
                                    ' joining its words with And, Or or near, before it becomes
                                    ' the parameter value.
                                    Case EnumOperation.Contains : PList.Add(New SqlParameter(PName, GetSearchQuery(C.KeyValue.ToString, C.ContainsType)))
                                    Case Else : PList.Add(New SqlParameter(PName, C.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            ' GetSerialsStrFromList turns the integer list into text, which goes
                            ' into the SQL directly with no parameter.
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(CType(C.KeyValue, List(Of Integer))))
                            ' The value is converted to Integer and written as a literal, so
                            ' KeyValue must convert to Integer; an enum value is written as its
                            ' number.
                            Case EnumDataType.Int : .Append(CType(C.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If _pass = True Then
                                    Dim R As RangeInfo = CType(C.KeyValue, RangeInfo)
                                    ' Writes two parameters, "from And to", so the operation before
                                    ' it must take two bounds.
                                    Dim PName As String = "@" & GetColumnName(C.ColName) & PList.Count
                                    ' Example: a range on Paydate with two parameters already in
                                    ' PList yields "@Paydate2 And @Paydate3".
                                    PList.Add(New SqlParameter(PName, R.FromValue))
                                    strCmd.Append(PName).Append(" And ")
                                    PName = "@" & GetColumnName(C.ColName) & PList.Count
                                    PList.Add(New SqlParameter(PName, R.ToValue))
                                    strCmd.Append(PName)
                                    R = Nothing
                                End If
                            ' No_DATA writes no value, for operations that need nothing after the
                            ' column.
                            Case EnumDataType.No_DATA
                            ' Other data types are sent as a parameter holding the value.
                            Case Else
                                Dim PName As String = "@" & GetColumnName(C.ColName) & PList.Count
                                ' The parameter's SQL type is inferred from the runtime type of
                                ' KeyValue.
                                PList.Add(New SqlParameter(PName, C.KeyValue))
                                .Append(PName)
                        End Select
                        Select Case C.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case C.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return strCmd.ToString
    End Function

    ''' <summary>
    ''' Splits the search text on spaces, dropping empty tokens, and rejoins the tokens. Outside a
    ''' quoted phrase they are joined with " And " or " Or " according to ContainsType, and inside
    ''' one with " near ". Example with And_: red car gives red And car, while "red car" in quotes
    ''' gives "red near car". Empty_ puts no separator between words, so red car becomes redcar.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strCmd As New System.Text.StringBuilder
        Dim _Strs() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim index As Integer = 0
        Dim _flagIsPhrase As Boolean = False
        With strCmd
            While (index < _Strs.Length)
                If index <> 0 Then
                    If _flagIsPhrase = True Then
                        ' No near is placed beside a token that is a lone quote mark. Example: the
                        ' tokens ", red, car, " give "red near car" with the quotes attached.
                        If Not _Strs(index - 1) = """" And Not _Strs(index) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A token with an odd number of quotes opens or closes a phrase, so a single
                ' quoted word leaves the phrase state as it was. Quotes must come in pairs, or
                ' the rest of the string is treated as a phrase.
                If (_Strs(index).Length - _Strs(index).Replace("""", "").Length) Mod 2 = 1 Then
                    If _flagIsPhrase = True Then _flagIsPhrase = False Else _flagIsPhrase = True
                End If
                strCmd.Append(_Strs(index))
                index = index + 1
            End While
        End With
        Return strCmd.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits as whole words, ignoring
    ''' case, each with at most one whitespace on either side. Each match is replaced by a space,
    ''' then runs of whitespace collapse to one and the result is trimmed. Example: "of the car"
    ''' becomes "car".
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Dim noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        Dim t As String = System.Text.RegularExpressions.Regex.Replace(s, noiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        t = System.Text.RegularExpressions.Regex.Replace(t, "\s+", " ")
        Return t.Trim()
    End Function

#End Region 'GET

#Region "Operations"

    ''' <summary>
    ''' Holds one row of GuardChecksView as public fields named like the view's columns. String
    ''' fields start as an empty string, so a column that is not read, or that holds DBNull, gives
    ''' "" instead of Nothing.
    ''' </summary>
    Class GuardChecksViewInfo

        Public Movedate As Integer
        Public CheckSerial As Integer
        Public Guard As Integer
        Public Gtype As Integer
        Public Code As Integer
        Public Movecode As Integer
        Public Sidecode As Integer
        Public Sidename As String = ""
        Public Paydate As Integer
        Public Amount As Decimal
        Public Person As String = ""
        Public Bankname As String = ""
        Public Status As Integer
        Public Closetext As String = ""
        Public Closedate As Integer
        Public Bank As Integer
        Public Safe As Integer
        Public Manualno As String = ""
        Public Checktype As Integer
        Public Rejected As Integer
        Public Movetext As String = ""
        Public Movename As String = ""
    End Class 'GuardChecksViewInfo

#End Region 'Operations

#Region "Delete"

    Enum EnumDeleteGuardChecksView
        Error_
        Success
    End Enum 'EnumDeleteGuardChecksView

#End Region 'Delete

#Region "UI"


    ''' <summary>
    ''' Names the view's columns for selects, filters, sorting and grouping; GetColumnName maps each
    ''' one to its SQL name.
    ''' </summary>
    Enum EnumColumns
        Movedate
        CheckSerial
        Guard
        Gtype
        Code
        Movecode
        Sidecode
        Sidename
        Paydate
        Amount
        Person
        Bankname
        Status
        Closetext
        Closedate
        Bank
        Safe
        Manualno
        Checktype
        Rejected
        Movetext
        Movename
        ''' <summary>
        ''' NoColumnName marks criteria that name no column and maps to an empty string.
        ''' </summary>
        NoColumnName
    End Enum 'EnumColumns

    ''' <summary>
    ''' Describes one where term for Getfilters, and KeyValue must match DataType. Txt takes any
    ''' value whose ToString is the text, ListOfInteger a List(Of Integer), Int a value convertible
    ''' to Integer and RangeValues a RangeInfo. ContainsType is read only for text criteria that use
    ''' Contains.
    ''' </summary>
    Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or

        Sub New()
        End Sub

        ''' <summary>
        ''' The defaults make a plain term joined with and, without brackets, whose Contains search
        ''' joins words with And.
        ''' </summary>
        Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub

    End Class 'Criteria

    ''' <summary>
    ''' One column of an order by; IsDesc adds desc after the bracketed name.
    ''' </summary>
    Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class 'SortColumn

#End Region

#Region "DISPOSE"

    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only drops the reference to DataObj; disposedValue makes later calls skip that
        ' step.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Tells the runtime not to call a finalizer for this object, since the cleanup has already
        ' run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region 'Dispose

    Dim DataObj As GuardChecksViewInfo = Nothing

    ''' <summary>
    ''' Looks up checks by manual number for one guard type and returns amount, guard, pay date,
    ''' side name and code through GetListDataObj, or Nothing on error. The manual number is sent as
    ''' its text form in a string parameter. The guard type is written into the SQL as its number. A
    ''' bank code of 0 adds no bank filter, so every bank is searched.
    ''' </summary>
    Function GetChecksInformationListByCheckManualCode(ByVal _ManualCode As Integer, ByVal _BankCode As Integer, ByVal _Gtype As SystemEnums.EnumGuardTypes) As List(Of GuardChecksViewInfo)

        Dim ColsList As New List(Of EnumColumns)

        With ColsList
            .Add(EnumColumns.Amount)
            .Add(EnumColumns.Guard)
            .Add(EnumColumns.Paydate)
            .Add(EnumColumns.Sidename)
            .Add(EnumColumns.Code)
        End With

        Dim cList As New List(Of Criteria)
        With cList
            .Add(New Criteria(EnumColumns.Manualno, EnumDataType.Txt, _ManualCode, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets))
            .Add(New Criteria(EnumColumns.Gtype, EnumDataType.Int, _Gtype, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets))
            If _BankCode <> 0 Then .Add(New Criteria(EnumColumns.Bank, EnumDataType.Int, _BankCode, EnumOperation.Equal, EnumCondition_And_Or.And_, EnumConditionPosition.NoBrackets))
        End With

        Return GetListDataObj(ColsList, cList)

    End Function

    'get the highest numeric check manual no for PayGuard for a bank
    Function GetNextPayableCheckManualNoForBank(ByVal _BankCode As Integer) As Integer
        ' Finds the largest manual number that SQL Server accepts as numeric among Pay_GuardOut
        ' checks for the bank, using 0 when there is none, and returns it plus one. Example:
        ' manual numbers 100, 099 and A12 give 101, and no numeric ones give 1. The float sum is
        ' converted to the Integer result on assignment. Errors are logged and give 0.
        Using _Con = New SqlConnection(ConStr)
            Try
                Using _Cmd = New SqlCommand("select isnull(max(case when ISNUMERIC(manualno)=1 then cast(manualno as float) end),0) from GuardChecksView where ISNUMERIC(manualno)=1 and gtype=@gtype and bank=@bank", _Con)
                    With _Cmd.Parameters
                        ' The guard type is fixed in the command, so callers choose only the bank.
                        .AddWithValue("@gtype", SystemEnums.EnumGuardTypes.Pay_GuardOut)
                        .AddWithValue("@bank", _BankCode)
                    End With
                    _Con.Open()
                    GetNextPayableCheckManualNoForBank = _Cmd.ExecuteScalar + 1
                    _Con.Close()
                End Using
            Catch ex As Exception
                LogError(ex, " :: @GuardChecksView_DAO.GetNextPayableCheckManualNoForBank")
                Return 0
            End Try
        End Using
    End Function
End Class 'GuardChecksView_DAO
