' Builds and runs SELECT queries against the SalesInvoicesTotalView view, and maps the resulting
' rows into SalesInvoicesTotalViewInfo objects. Callers name columns through EnumColumns, describe
' WHERE conditions with Criteria objects and describe ordering with SortColumn objects.
' GetDataTable turns these into SQL text using Getfilters, GetSortQuery and GetColumnName,
' collecting SqlParameters as it goes, and then fills a DataSet. GetListDataObj calls GetDataTable
' and copies the requested columns of its first table into objects. GetSearchQuery rewrites search
' text for Contains filters, and GetSqlParameterName keeps parameter names unique within one
' query.
Imports System.Data
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions
Imports System.Text

Public Class SalesInvoicesTotalView_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region " IDisposable Support "
    ''' <summary>
    ''' Dispose sets this reference back to Nothing.
    ''' </summary>
    Private DataObj As SalesInvoicesTotalViewInfo = Nothing
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' Both values go to the base constructor. When no transaction is passed, GetDataTable later
    ''' opens its own connection from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' GetColumnName maps each value to the matching view column. NoColumnName maps to an empty
    ''' name, and Getfilters writes no column at all for a filter that uses it.
    ''' </summary>
    Public Enum EnumColumns
        Movedate = 0
        Docserial = 1
        Code = 2
        Doctype = 3
        Store = 4
        Clientname = 5
        Clientcode = 6
        Invoice = 7
        Discount = 8
        Taxesdiscount = 9
        Payment = 10
        Returned = 11
        Unpaid = 12
        Duedate = 13
        Salesman = 14
        NoColumnName = 15
    End Enum

    Public Enum EnumDeleteSalesInvoicesTotalView
        Error_
        Success
    End Enum

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the first call clears DataObj. Later calls just set the flag again, so Dispose can
        ' be called repeatedly.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Dispose(True) holds all the cleanup. Suppressing finalization is harmless here because
        ' the class declares no finalizer.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. The paged form returns two
    ''' tables: d0 holds the page and d1 holds the total row count. The unpaged form returns one
    ''' table. A query error without a transaction is only logged, so the caller gets back an empty
    ''' DataSet. Inside a transaction, the error is rethrown as a new Exception that carries the
    ''' original exception text.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing,
                Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SQLStr As New Text.StringBuilder

        Dim Params As New List(Of SqlParameter)
        Dim Sorted As Boolean
        ' Paging is chosen only when a RangeInfo is supplied and its Enable flag is set. Any other
        ' case produces a plain select.
        Dim Paged As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable = True Then
                Paged = True
            End If
        End If
        With SQLStr
            If Paged Then
                ' Paging wraps the query in a common table expression named tbl. A ROW_NUMBER
                ' column is added to it, and the outer select filters on that column.
                .Append("with tbl as (select ")
            Else
                .Append("select ")

                ' TOP is placed here only for the unpaged form. For the paged form it goes on the
                ' outer select instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            For Each ColElem As EnumColumns In Cols
                ' Each column is followed by a comma. In the paged form, that comma also separates
                ' the last column from the Row_number expression.
                .Append(GetColumnName(ColElem)).Append(",")
            Next
            If Paged Then 'row_number
                .Append("Row_number() over ( order by ")
                Sorted = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery starts with " order by ", which cannot appear inside OVER
                        ' (order by ...). The prefix is cut off so that only the column list
                        ' remains.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        Sorted = False
                    End If
                Else
                    Sorted = False
                End If

                If Sorted = False Then
                    Dim ColsNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColsNames.Length - 1
                        If ColsNames(i).ToLower = "serial" Then
                            .Append("serial")
                            Sorted = True
                            Exit For
                        End If
                    Next
                    ' With no sort columns, the numbering falls back to the first requested
                    ' column. Paging therefore needs Cols to hold at least one entry, or
                    ' Cols.Item(0) fails.
                    If Sorted = False Then
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Removes the trailing comma left by the column loop, which only the paged form
                ' needs.
                .Remove(.Length - 1, 1)
            End If
            ' The always-true condition 0 = 0 lets every filter begin with " and " or " or "
            ' without special handling for the first one.
            .Append(" From [SalesInvoicesTotalView] where 0 = 0 ")

            ' filters 
            .Append(Getfilters(Filters, Params))
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each GCol_ As EnumColumns In GroupBy
                        .Append(GetColumnName(GCol_)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            ' Unpaged queries take their ORDER BY directly. Paged queries are ordered by RowNumber
            ' instead, so SortColumns only shapes the numbering there.
            If Not Paged Then
                ' sort the temp table
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else 'query close
                .Append(")select ")


                ' Snapshots the text built so far, ending in ")select ", so that the same CTE can
                ' be reused in a second statement that counts rows.
                Dim str_Select_Cols As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")

                If RowNumber.Enable Then
                    ' Example: FromValue 11 and ToValue 20 give "where RowNumber between 11 and
                    ' 20", which is the rows numbered 11 through 20 inclusive. For Code and Store
                    ' sorted by Store descending, the batch reads: with tbl as (select
                    ' Code,Store,Row_number() over ( order by [Store] desc) as 'RowNumber' From
                    ' [SalesInvoicesTotalView] where 0 = 0 )select * from tbl where RowNumber
                    ' between 11 and 20 order by RowNumber; then the same CTE followed by select
                    ' count(*) as RowsCount from tbl.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The count statement repeats the whole CTE, filters included, but has no
                ' RowNumber range. RowsCount is therefore the total number of matching rows, not
                ' the size of the page.
                .Append(";").Append(str_Select_Cols).Append(" count(*) as RowsCount from tbl")
                str_Select_Cols = Nothing
            End If
        End With

        Dim DS = New DataSet("D")
        Dim Con As SqlConnection = Nothing
        ' Inside a transaction, the command must run on that transaction's own connection.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If
        Using Cmd As New SqlCommand(SQLStr.ToString, Con)
            With Cmd
                SQLStr = Nothing
                If Params.Count > 0 Then
                    For Each ParamElem As SqlParameter In Params
                        .Parameters.Add(ParamElem)
                    Next
                    ' Getfilters already used these parameters to build the SQL text. They are
                    ' moved onto the command and the list is emptied.
                    Params.Clear()
                End If
                Params = Nothing
                If Not IsNothing(DBTrans) Then
                    .Transaction = DBTrans
                End If
                Using adp As New SqlDataAdapter(Cmd)
                    Try
                        ' SqlDataAdapter.Fill opens a closed connection itself and closes it again
                        ' afterwards. Each statement in the batch becomes a separate table.
                        adp.Fill(DS)
                        For i As Integer = 0 To DS.Tables.Count - 1
                            ' The default table names are replaced with d0, d1 and so on, which
                            ' callers can rely on.
                            DS.Tables(i).TableName = "d" & i
                        Next
                    Catch ex As Exception
                        LogError(ex, " ::SalesInvoicesTotalView.GetDataTable")
                        If Not IsNothing(DBTrans) Then
                            Throw New Exception(ex.ToString)
                        End If
                    End Try
                End Using
            End With
        End Using
        Return DS
    End Function

    Public Class SortColumn
        ''' <summary>
        ''' GetSortQuery writes the column in square brackets and adds " desc" when IsDesc is set.
        ''' </summary>
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' KeyValue must match DataType: a RangeInfo for RangeValues, a List(Of Integer) for
    ''' ListOfInteger, and an Integer or DBNull for Int. Int and ListOfInteger values are written
    ''' into the SQL text; all other types travel as SQL parameters.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' The parameterless constructor leaves every enum field at its zero value. ContainsType
        ''' only matters for Txt filters that use the Contains operation.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType,
                       ByVal Value As Object, ByVal Operation_ As EnumOperation,
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' Only the columns listed in Cols are copied. Other fields, and columns that hold DBNull, keep
    ''' their defaults: zero, or an empty Clientname. On any failure, including a failure while
    ''' mapping, the error is logged and Nothing is returned rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0,
                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of SalesInvoicesTotalViewInfo)

        Dim RetList As New List(Of SalesInvoicesTotalViewInfo)
        Try
            ' Only the first table is read. For a paged request that table is the page, and the
            ' row-count table is ignored.
            For Each Row_ As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim DataObj As New SalesInvoicesTotalViewInfo

                For Each ColElem As EnumColumns In Cols

                    ' Each case reads the column by its view name, so every column in Cols must
                    ' exist in the result. A GroupBy that drops a column would make that lookup
                    ' fail.
                    Select Case ColElem
                        Case EnumColumns.Movedate
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                ' Assignment relies on implicit conversion from the database value
                                ' to the field type.
                                DataObj.Movedate = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Docserial
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Docserial = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Code
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Code = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Doctype
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Doctype = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Store
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Store = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Clientname
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Clientname = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Clientcode
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Clientcode = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Invoice
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Invoice = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Discount
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Discount = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Taxesdiscount
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Taxesdiscount = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Payment
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Payment = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Returned
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Returned = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Unpaid
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Unpaid = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Duedate
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Duedate = Row_.Item(GetColumnName(ColElem))
                            End If

                        Case EnumColumns.Salesman
                            If Not IsDBNull(Row_.Item(GetColumnName(ColElem))) Then
                                DataObj.Salesman = Row_.Item(GetColumnName(ColElem))
                            End If

                    End Select
                Next
                RetList.Add(DataObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: SalesInvoicesTotalView.GetListDataObj")
            RetList = Nothing
        End Try
        Return RetList
    End Function

    ''' <summary>
    ''' Only copies the arguments into a new SalesInvoicesTotalViewInfo. Nothing is read from the
    ''' database.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal Docserial As Integer,
            ByVal Code As Integer, ByVal Doctype As Integer,
            ByVal Store As Integer, ByVal Clientname As String,
            ByVal Clientcode As Integer, ByVal Invoice As Decimal,
            ByVal Discount As Decimal, ByVal Taxesdiscount As Decimal,
            ByVal Payment As Decimal, ByVal Returned As Decimal,
            ByVal Unpaid As Decimal, ByVal Duedate As Integer,
            ByVal Salesman As Integer) As SalesInvoicesTotalViewInfo

        Dim SalesInvoicesTotalViewObj = New SalesInvoicesTotalViewInfo
        With SalesInvoicesTotalViewObj
            .Movedate = Movedate
            .Docserial = Docserial
            .Code = Code
            .Doctype = Doctype
            .Store = Store
            .Clientname = Clientname
            .Clientcode = Clientcode
            .Invoice = Invoice
            .Discount = Discount
            .Taxesdiscount = Taxesdiscount
            .Payment = Payment
            .Returned = Returned
            .Unpaid = Unpaid
            .Duedate = Duedate
            .Salesman = Salesman

        End With
        Return SalesInvoicesTotalViewObj
    End Function

    ''' <summary>
    ''' Values outside the enum reach Case Else, where ToString yields their number as text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Docserial
                Return "Docserial"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.Doctype
                Return "Doctype"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Clientname
                Return "Clientname"
            Case EnumColumns.Clientcode
                Return "Clientcode"
            Case EnumColumns.Invoice
                Return "Invoice"
            Case EnumColumns.Discount
                Return "Discount"
            Case EnumColumns.Taxesdiscount
                Return "Taxesdiscount"
            Case EnumColumns.Payment
                Return "Payment"
            Case EnumColumns.Returned
                Return "Returned"
            Case EnumColumns.Unpaid
                Return "Unpaid"
            Case EnumColumns.Duedate
                Return "Duedate"
            Case EnumColumns.Salesman
                Return "Salesman"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SB As New StringBuilder
        With SB
            ' Example: Store descending, then Code, gives " order by [Store] desc,[Code]". The
            ' final comma is removed by the step after the loop.
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' Random ordering is added as a last tiebreak after the explicit columns. With no
            ' columns, it becomes the whole ordering.
            If RandomResults Then
                If SB.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SB.ToString
    End Function

    ''' <summary>
    ''' Produces the text that follows "where 0 = 0" and adds the needed SqlParameters to PList.
    ''' PList must already exist. A Nothing Filters list yields an empty string. The layout for each
    ''' filter is: connector, optional "(", column, operation, value, optional ")". For Contains the
    ''' layout is instead: what GetOperation returns, "(", column, ", ", value, ")".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SB As New StringBuilder
        If Not IsNothing(Filters) Then
            ' Holds the parameter names already used in this query, so that two filters on the
            ' same column get different names.
            Dim ParamsNames As New List(Of String)
            Dim ParamName As String = "               'Column name to be filtered"
            With SB
                Dim IsEnabled As Boolean = True
                For Each Filter As Criteria In Filters
                    IsEnabled = True
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        ' A range filter whose RangeInfo is not enabled is skipped completely,
                        ' including its connector and any bracket it was meant to open or close.
                        IsEnabled = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If IsEnabled Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, for example right after an open bracket
                            ' placed by another filter.
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select

                        ' NoColumnName leaves out the column, so the operation and value can stand
                        ' alone.
                        If Filter.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(Filter.ColName))
                        End If

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select

                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                ParamName = GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName))
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' For a Contains search, the text is first rewritten by
                                        ' GetSearchQuery. Either way, the text reaches the server
                                        ' as a parameter rather than as SQL.
                                        PList.Add(New SqlParameter("@" & ParamName, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & ParamName, Filter.KeyValue.ToString))
                                End Select
                                .Append("@").Append(ParamName)
                            Case EnumDataType.ListOfInteger
                                ' List values are written straight into the SQL text through
                                ' GetSerialsStrFromList, not as parameters.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                If IsDBNull(Filter.KeyValue) Then
                                    .Append("null")
                                Else
                                    ' DBNull becomes the literal null. Any other value is
                                    ' converted with CInt and written into the text, so it must be
                                    ' convertible to Integer.
                                    .Append(CInt(Filter.KeyValue))
                                End If
                            Case EnumDataType.RangeValues
                                If IsEnabled Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' Two parameters are added for one column. For Movedate,
                                        ' the names are @Movedate and @Movedate1, and the text
                                        ' appended after the operation is "@Movedate And
                                        ' @Movedate1".
                                        PList.Add(New SqlParameter("@" & GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName)), .FromValue))
                                        PList.Add(New SqlParameter("@" & GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName)), .ToValue))
                                        SB.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            ' No_DATA adds no value, which allows operations that are complete on
                            ' their own.
                            Case EnumDataType.No_DATA
                            Case Else
                                ParamName = GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName))
                                ' All remaining data types pass KeyValue unchanged as a parameter
                                ' value.
                                PList.Add(New SqlParameter("@" & ParamName, Filter.KeyValue))
                                .Append("@").Append(ParamName)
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
            ParamsNames = Nothing
        End If
        Return SB.ToString
    End Function

    ''' <summary>
    ''' Adds "1" until the name is unused, and records the name it returns. Example: three filters
    ''' on Code get Code, Code1 and Code11. ParamsNames must not be Nothing.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim RetName As String = ColName
        If ParamsNames.Contains(ColName) Then
            RetName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return RetName
    End Function

    ''' <summary>
    ''' Words are split on spaces, empty ones dropped, and joined with " And " or " Or " according to
    ''' ContainsType; Empty_ joins them with nothing. Inside a quoted phrase they are joined with "
    ''' near " instead.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Index As Integer
        Dim InQuotes As Boolean
        Dim Words() As String
        Dim SB As New StringBuilder
        ' The empty words that consecutive spaces would yield are dropped.
        Words = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Index = 0
        InQuotes = False
        With SB
            ' An empty or all-space string gives no words, and so an empty result.
            While Index < Words.Length
                If Index <> 0 Then
                    If InQuotes Then
                        ' The separator depends on the state left by the previous word. A word
                        ' that closes a phrase is therefore still joined with " near ". No " near
                        ' " is added next to a word that is a lone quote mark.
                        If Not Words(Index - 1) = """" And Not Words(Index) = """" Then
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
                ' A word with an odd number of quote marks toggles phrase mode. For example, with
                ' And_, red "big car" blue becomes red And "big near car" And blue.
                If (Words(Index).Length - Words(Index).Replace("""", "").Length) Mod 2 = 1 Then
                    If InQuotes Then
                        InQuotes = False
                    Else
                        InQuotes = True
                    End If
                End If
                SB.Append(Words(Index))
                Index += 1
            End While
        End With
        Return SB.ToString
    End Function

    Public Function StripNoiseWords(ByVal s As String) As String
        ' The pattern matches each listed word as a whole word, without regard to case, together
        ' with one optional whitespace character on each side. The list includes single letters
        ' and digits.
        Dim NoiseWordsPattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match becomes a single space. Example: "The red car" gives " red car", which the
        ' trim then turns into "red car".
        Dim Result As String = Regex.Replace(s, NoiseWordsPattern, " ", RegexOptions.IgnoreCase)
        ' Runs of whitespace left by removed words are collapsed into one space.
        Result = Regex.Replace(Result, "\s+", " ")
        Return Result.Trim
    End Function

    ''' <summary>
    ''' Values filled from one row of the view. Fields keep their defaults, zero or an empty
    ''' Clientname, when a column was not requested or held DBNull.
    ''' </summary>
    Public Class SalesInvoicesTotalViewInfo
        Public Movedate As Integer
        Public Docserial As Integer
        Public Code As Integer
        Public Doctype As Integer
        Public Store As Integer
        Public Clientname As String = ""
        Public Clientcode As Integer
        Public Invoice As Decimal
        Public Discount As Decimal
        Public Taxesdiscount As Decimal
        Public Payment As Decimal
        Public Returned As Decimal
        Public Unpaid As Decimal
        Public Duedate As Integer
        Public Salesman As Integer
    End Class

End Class
