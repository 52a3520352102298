' Reads rows from the ViewResKitchenDisplayUnitMoves database view and returns them either as a
' DataSet or as a list of typed row objects. Callers describe a query with EnumColumns values,
' Criteria filters, SortColumn entries, optional grouping and an optional RangeInfo row window.
' GetDataTable turns these into one SQL text through GetColumnName, Getfilters and GetSortQuery,
' and binds text and range values as numbered parameters collected in a shared list.
' GetListDataObj runs GetDataTable and copies each requested column into a
' ViewResKitchenDisplayUnitMoveInfo. GetSearchQuery rewrites words for full-text Contains filters,
' and StripNoiseWords removes common words and single characters from a string.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data
Imports System.Data.SqlClient
''' <summary>
''' The connection string and database name given to the constructor go to the SoftexDAO base, and
''' GetDataTable opens its own connection from ConStr whenever no transaction is passed.
''' </summary>
Public Class ViewResKitchenDisplayUnitMoves
    Inherits SoftexDAO
    Implements IDisposable
#Region "Enums"
    ''' <summary>
    ''' GetColumnName maps each member except NoColumnName to the view column of the same name.
    ''' NoColumnName maps to an empty name, so a filter using it emits only its operator and value.
    ''' </summary>
    Public Enum EnumColumns
        KitchenUnit
        DisplayType
        Itemcode
        Ordertime
        Qty
        Remarks
        Restable
        Salesman
        TableOrderItemSerial
        TableName
        Itemname
        MinutesFromOrderTime
        NoColumnName
    End Enum
    ''' <summary>
    ''' Error_ is fixed at 0, and Success follows at 1.
    ''' </summary>
    Public Enum EnumDeleteViewResKitchenDisplayUnitMove
        Error_ = 0
        Success
    End Enum

#End Region
#Region "Classes"

    ''' <summary>
    ''' Holds one view row. The string fields start as "", so text columns that were not requested,
    ''' or that came back null, read as empty text rather than Nothing.
    ''' </summary>
    Public Class ViewResKitchenDisplayUnitMoveInfo

        Public KitchenUnit As Integer
        Public DisplayType As Integer
        Public Itemcode As Integer
        Public Ordertime As Date
        Public Qty As Decimal
        Public Remarks As String = ""
        Public Restable As Integer
        Public Salesman As Integer
        Public TableOrderItemSerial As Integer
        Public TableName As String = ""
        Public Itemname As String = ""
        Public MinutesFromOrderTime As Integer
    End Class

    ''' <summary>
    ''' One filter condition for Getfilters. KeyValue must fit DataType: a RangeInfo for
    ''' RangeValues, a List(Of Integer) for ListOfInteger, and a value CInt accepts for Int.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or

        Public Position As EnumConditionPosition
        Public Sub New()
        End Sub
        ''' <summary>
        ''' ContainsSearchType is stored in ContainsType, and it is read only for Txt filters whose
        ''' operation is Contains, where it decides how the search words are joined.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, _
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
        Public ContainsType As EnumCondition_And_Or
    End Class

    ''' <summary>
    ''' One ORDER BY entry. GetSortQuery wraps the column name in brackets and adds " desc" when
    ''' IsDesc is set.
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
    ''' Only Dispose touches this field, setting it back to Nothing.
    ''' </summary>
    Private DataObj As ViewResKitchenDisplayUnitMoveInfo = Nothing
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    ''' <summary>
    ''' Builds and runs one SELECT against the view. With an enabled RowNumber it wraps the query in
    ''' a CTE and returns two tables, d0 holding the page and d1 holding the total RowsCount.
    ''' Otherwise it returns a single table d0.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
                             ByVal Filters As List(Of Criteria), _
                             Optional ByVal RowNumber As RangeInfo = Nothing, _
                             Optional ByVal ResultsCount As Integer = 0, _
                             Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                             Optional ByVal RandomResults As Boolean = False, _
                             Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                             Optional ByRef DBTrans As SqlTransaction = Nothing _
                             ) As DataSet
        Dim Str As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        ' Paging applies only when a RangeInfo is supplied and its Enable flag is set. A disabled
        ' range behaves like no range.
        Dim IsRowNumber As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                IsRowNumber = True
            End If
        End If
        With Str
            If IsRowNumber Then
                ' In paging mode the column list goes into a CTE named tbl, so TOP is applied
                ' later to the outer select rather than here.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Each column is followed by a comma. In paging mode that comma is kept so Row_number
            ' can follow, and otherwise it is removed further down.
            For Each _Col As EnumColumns In Cols
                .Append(GetColumnName(_Col)).Append(",")
            Next
            If IsRowNumber Then
                .Append("Row_number() over ( order by ")
                ' Row_number needs an ORDER BY. It uses the caller's sort columns when there are
                ' any, and otherwise a fallback column chosen below.
                Dim SortColAdded As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", so that prefix
                        ' is cut off and only the column list stays inside the over() clause.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortColAdded = False
                    End If
                Else
                    SortColAdded = False
                End If
                If Not SortColAdded Then
                    ' Looks for an enum member named serial, in any letter case, to use as the
                    ' default order. None of the current EnumColumns members has that name, so the
                    ' fallback below supplies the column.
                    Dim ColNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    Dim i As Integer
                    For i = 0 To ColNames.Length - 1
                        If ColNames(i).ToLower = "serial" Then
                            .Append("serial")
                            SortColAdded = True
                            Exit For
                        End If
                    Next
                    If Not SortColAdded Then
                        ' Falls back to the first selected column, so paging without sort columns
                        ' requires Cols to hold at least one entry.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma after the last selected column.
                .Remove(.Length - 1, 1)
            End If
            ' The always-true "0 = 0" lets every filter from Getfilters begin with its own and/or
            ' connector.
            .Append(" From [ViewResKitchenDisplayUnitMoves] where 0 = 0 ")
            .Append(Getfilters(Filters, PList))

            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each _Col As EnumColumns In GroupBy
                        .Append(GetColumnName(_Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If Not IsRowNumber Then
                ' Outside paging mode the ORDER BY goes at the end of the query. In paging mode
                ' the sort has already gone into Row_number.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")")
                .Append("select ")
                ' Captures "with tbl as (...)select " here, so the same CTE can be reused at the
                ' end for a second, counting statement.
                Dim TableQuery As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' For example, FromValue 11 and ToValue 20 give "where RowNumber between 11
                    ' and 20", which is the second page of ten rows. Both bounds are converted
                    ' with CInt.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Adds a second statement that reuses the captured CTE text and counts every row
                ' tbl produces, ignoring the page window. This is why the result holds a second
                ' table.
                .Append(";").Append(TableQuery).Append(" count(*) as RowsCount from tbl")
                TableQuery = Nothing
            End If

        End With
        Dim _Ds As New DataSet("D")
        Dim DBCon As SqlConnection = Nothing
        ' Outside a transaction a fresh connection is made, and SqlDataAdapter.Fill opens and
        ' closes it around the query. Inside a transaction the transaction's own connection is
        ' used, so the command also joins the transaction.
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection
        End If
        Using Com As New SqlCommand(Str.ToString, DBCon)
            Str = Nothing
            If PList.Count > 0 Then
                For Each _Param As SqlParameter In PList
                    Com.Parameters.Add(_Param)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                Com.Transaction = DBTrans
            End If
            Using DA As New SqlDataAdapter(Com)
                Try
                    DA.Fill(_Ds)
                    For i As Integer = 0 To _Ds.Tables.Count - 1
                        ' Renames the result tables by position, so callers can find the page as
                        ' d0 and the count as d1.
                        _Ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ViewResKitchenDisplayUnitMoves.GetDataTable")
                    ' Errors are logged in every case, but they are rethrown only inside a
                    ' transaction, so the caller can roll back. Without a transaction the method
                    ' returns whatever the data set holds at that point.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return _Ds
    End Function
    ''' <summary>
    ''' Runs GetDataTable without random order and without a transaction, then turns each row of the
    ''' first table into an info object. On any error it logs and returns Nothing instead of a list.
    ''' </summary>
    Public Function GetListDataObj( _
                                   ByVal Cols As List(Of EnumColumns), _
                                   ByVal Filters As List(Of Criteria), _
                                   Optional ByVal RowNumber As RangeInfo = Nothing, _
                                   Optional ByVal ResultsCount As Integer = 0, _
                                   Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                   Optional ByVal GroupBy As List(Of EnumColumns) = Nothing _
                                  ) As List(Of ViewResKitchenDisplayUnitMoveInfo)
        Dim _Result As New List(Of ViewResKitchenDisplayUnitMoveInfo)
        Try
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim Obj As New ViewResKitchenDisplayUnitMoveInfo
                ' Only the requested columns are copied. Fields for columns not in Cols keep their
                ' defaults: 0, "", or the default Date.
                For Each _Col As EnumColumns In Cols


                    ' Each value is assigned through implicit conversion from the row's Object.
                    ' Null columns are skipped, so those fields keep their defaults.
                    Select Case _Col

                        Case EnumColumns.KitchenUnit
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.KitchenUnit = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.DisplayType
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.DisplayType = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Itemcode = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Ordertime
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Ordertime = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Qty
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Qty = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Remarks = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Restable
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Restable = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Salesman
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Salesman = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.TableOrderItemSerial
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.TableOrderItemSerial = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.TableName
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.TableName = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.Itemname
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.Itemname = Row(GetColumnName(_Col))
                            End If

                        Case EnumColumns.MinutesFromOrderTime
                            If Not IsDBNull(Row(GetColumnName(_Col))) Then
                                Obj.MinutesFromOrderTime = Row(GetColumnName(_Col))
                            End If

                    End Select
                Next
                _Result.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: ViewResKitchenDisplayUnitMoves.GetListDataObj")
            ' Nothing, not an empty list, tells the caller that reading or converting the rows
            ' failed.
            _Result = Nothing
        End Try
        Return _Result
    End Function

    ''' <summary>
    ''' Builds an info object straight from the arguments, without touching the database.
    ''' </summary>
    Public Function GetObject( _
                               ByVal KitchenUnit As Integer, _
                            ByVal DisplayType As Integer, _
                            ByVal Itemcode As Integer, _
                            ByVal Ordertime As Date, _
                            ByVal Qty As Decimal, _
                            ByVal Remarks As String, _
                            ByVal Restable As Integer, _
                            ByVal Salesman As Integer, _
                            ByVal TableOrderItemSerial As Integer, _
                            ByVal TableName As String, _
                            ByVal Itemname As String, _
                            ByVal MinutesFromOrderTime As Integer _
                              ) As ViewResKitchenDisplayUnitMoveInfo
        Dim _Result As New ViewResKitchenDisplayUnitMoveInfo
        With _Result
            .KitchenUnit = KitchenUnit
            .DisplayType = DisplayType
            .Itemcode = Itemcode
            .Ordertime = Ordertime
            .Qty = Qty
            .Remarks = Remarks
            .Restable = Restable
            .Salesman = Salesman
            .TableOrderItemSerial = TableOrderItemSerial
            .TableName = TableName
            .Itemname = Itemname
            .MinutesFromOrderTime = MinutesFromOrderTime
        End With
        Return _Result
    End Function


    ''' <summary>
    ''' Used both for SQL text and for DataRow lookup in GetListDataObj, so the returned names must
    ''' match the view's column names exactly.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.KitchenUnit : Return "KitchenUnit"
            Case EnumColumns.DisplayType : Return "DisplayType"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Ordertime : Return "Ordertime"
            Case EnumColumns.Qty : Return "Qty"
            Case EnumColumns.Remarks : Return "Remarks"
            Case EnumColumns.Restable : Return "Restable"
            Case EnumColumns.Salesman : Return "Salesman"
            Case EnumColumns.TableOrderItemSerial : Return "TableOrderItemSerial"
            Case EnumColumns.TableName : Return "TableName"
            Case EnumColumns.Itemname : Return "Itemname"
            Case EnumColumns.MinutesFromOrderTime : Return "MinutesFromOrderTime"
            Case EnumColumns.NoColumnName : Return ""
            ' Any value outside the listed members falls back to the enum's ToString text.
            Case Else : Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns "" when there are no sort columns and RandomResults is False. For example, Qty
    ''' descending then Itemname gives " order by [Qty] desc,[Itemname]".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim _Str As New StringBuilder

        With _Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each _Column As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(_Column.Column)).Append("]").Append(IIf(_Column.IsDesc, " desc", "")).Append(",")
                Next

                'Remove Last "," 
                .Remove(.Length - 1, 1)
            End If
            ' newid() gives every row a new random key. It is added after the caller's columns as
            ' a tie-breaker, or used alone as the only order.
            If RandomResults Then
                If _Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return _Str.ToString
    End Function

    ''' <summary>
    ''' Returns condition text that is appended after "where 0 = 0". Every parameter it needs is
    ''' added to PList, which is the caller's list, so the parameter names and the SQL text stay in
    ''' step.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim _Str As New StringBuilder
        If Not IsNothing(Filters) Then
            With _Str
                Dim IsValid As Boolean = True
                For Each _fil As Criteria In Filters
                    IsValid = True
                    ' A RangeValues filter whose RangeInfo is disabled is skipped entirely,
                    ' connector included, so it leaves no trace in the SQL.
                    If _fil.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(_fil.KeyValue) Then
                            IsValid = DirectCast(_fil.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If IsValid = True Then
                        ' Each condition begins with its connector. Empty_ adds none, which only
                        ' reads correctly right after an open bracket or similar.
                        Select Case _fil.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                ' Do Nothing
                        End Select

                        Select Case _fil.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        ' A Contains filter is written as the operator text followed by "(column,
                        ' value)", instead of as "column operator value".
                        Select Case _fil.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(_fil.Operation)).Append("(")
                        End Select

                        Select Case _fil.ColName
                            Case EnumColumns.NoColumnName
                                ' Do nothing
                            Case Else
                                .Append(GetColumnName(_fil.ColName))
                        End Select


                        Select Case _fil.Operation
                            Case EnumOperation.NO_Operation
                                ' NO Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case Else
                                .Append(GetOperation(_fil.Operation))
                        End Select

                        Select Case _fil.DataType
                            Case EnumDataType.Txt
                                Select Case _fil.Operation
                                    Case EnumOperation.Contains
                                        ' Text values are bound as a numbered parameter, for
                                        ' example @f0. With Contains, the value
                                        ' is first rewritten into search syntax.
                                        .Append(AddFilterParameter(PList, GetSearchQuery(_fil.KeyValue.ToString, _fil.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, _fil.KeyValue.ToString))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The list of integers is written straight into the SQL text as
                                ' GetSerialsStrFromList formats it, with no parameters.
                                .Append(GetSerialsStrFromList(CType(_fil.KeyValue, List(Of Integer))))

                            Case EnumDataType.Int
                                ' Int values are converted with CInt and written as literal
                                ' numbers, not as parameters.
                                .Append(CInt(_fil.KeyValue))
                            Case EnumDataType.RangeValues
                                If IsValid Then
                                    With DirectCast(_fil.KeyValue, RangeInfo)
                                        ' A range becomes two parameters joined by " And ", for
                                        ' example "@f2 And @f3", which fits an operator such as
                                        ' between coming before it.
                                        _Str.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            ' No_DATA writes no value, for conditions that are complete with just
                            ' the column and operator.
                            Case EnumDataType.No_DATA
                            ' Any other data type is passed as a parameter with its value
                            ' unchanged.
                            Case Else : .Append(AddFilterParameter(PList, _fil.KeyValue))
                        End Select

                        Select Case _fil.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case _fil.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return _Str.ToString
    End Function

    Private Function AddFilterParameter(ByVal PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim Name As String = "@f" & PList.Count
        Dim Param As New SqlParameter()
        Param.ParameterName = Name
        Param.Value = If(Value, DBNull.Value)
        PList.Add(Param)
        Return Name
    End Function

    ''' <summary>
    ''' This turns plain words into a full-text search condition. Words are split on spaces
    ''' and joined with And or Or according to ContainsType. Empty_ joins them with nothing. Words
    ''' inside a double-quoted phrase are joined with " near " instead. For example, hot "extra
    ''' cheese" becomes hot And "extra near cheese".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim _Str As New StringBuilder
        Dim SpArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim InQuotes As Boolean = False
        With _Str
            For i = 0 To SpArr.Length - 1
                If i <> 0 Then
                    If InQuotes Then
                        ' A quote mark standing alone as its own word gets no "near" on either
                        ' side. For example, hot " extra cheese " splits into hot, ", extra,
                        ' cheese, " and produces hot And "extra near cheese".
                        If Not SpArr(i - 1) = """" And Not SpArr(i) = """" Then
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
                ' Any token containing an odd number of quote marks toggles the phrase state, so an
                ' unmatched quote keeps every later word in near mode.
                If (SpArr(i).Length - SpArr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InQuotes Then
                        InQuotes = False
                    Else
                        InQuotes = True
                    End If
                End If
                _Str.Append(SpArr(i))
            Next
        End With

        Return _Str.ToString
    End Function

    ''' <summary>
    ''' Removes the listed common words, digits and single letters, matched whole word and ignoring
    ''' case. For example, "the hot pizza" becomes "hot pizza".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim sPattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match takes up to one space on each side and is replaced by a single space, so the
        ' words around it stay apart.
        Dim Result As String = Regex.Replace(s, sPattern, " ", RegexOptions.IgnoreCase)
        ' Removing words can leave runs of spaces, which are collapsed to one space and then
        ' trimmed at both ends.
        Result = Regex.Replace(Result, "\s+", " ")
        Return Result.Trim
    End Function
    ''' <summary>
    ''' The disposedValue flag makes repeated calls do nothing after the first one. No managed
    ''' resources are released here, and the only cleanup is clearing DataObj.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' Dispose Managed resources
            End If

            DataObj = Nothing

        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Finalization is suppressed once cleanup has run through Dispose(True).
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
