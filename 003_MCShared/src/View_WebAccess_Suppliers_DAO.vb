' Builds SELECT queries against the View_WebAccess_Suppliers view and runs them, returning either
' a raw DataSet or a list of typed supplier rows. GetDataTable assembles the SQL: GetColumnName
' maps each enum member to a view column, Getfilters turns Criteria into where-clause text while
' collecting SqlParameters into a shared list, and GetSortQuery builds the order by. When a
' RowNumber range is enabled, the select is wrapped in a CTE numbered with Row_number, and a
' second statement counts all rows. GetListDataObj runs GetDataTable without a transaction and
' copies only the requested columns into View_WebAccess_Supplierinfo objects. A caller's
' SqlTransaction, when given, supplies the connection and makes query failures rethrow instead of
' only being logged.
Imports System.Data.SqlClient
Imports System.Text
Imports Telerik.Reporting
Imports SoftexEngine2013
Imports System.Reflection.Emit
Imports MC_Shared.CL_WEB

Public Class View_WebAccess_Suppliers_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "Variables"
    ''' <summary>
    ''' Only Dispose(Boolean) touches this field, setting it back to Nothing.
    ''' </summary>
    Private DataObj As View_WebAccess_Supplierinfo = Nothing


    ''' <summary>
    ''' Each member except AllColumns and NoColumnName maps to a view column through GetColumnName;
    ''' AllColumns is written as * in the select list, and NoColumnName leaves the column out of a
    ''' filter.
    ''' </summary>
    Public Enum EnumColumns
        AllColumns
        OrderByName
        Name
        Serial
        Status
        Branch
        Climit
        LastTransDatex
        Balance
        NoColumnName
    End Enum


    Public Enum EnumDeleteView_WebAccess_Supplier

        Error_
        Success

    End Enum

#End Region
#Region "Class"
    '''  ---------------------------------------------------------------------------------------
    ''' <summary> 
    ''' Search Parameters For  View_WebAccess_Supplier
    ''' </summary>
    ''' <remarks>
    ''' </remarks>
    '''  ---------------------------------------------------------------------------------------
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' How KeyValue is read depends on DataType: a RangeInfo for RangeValues, a List(Of
        ''' Integer) for ListOfInteger, an Integer or DBNull for Int, text for Txt, and any other
        ''' object becomes a parameter value.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation = Nothing
        ''' <summary>
        ''' The where clause always starts with Serial&lt;&gt;0, so each filter's And/Or joins it to
        ''' whatever was written before it, including the first filter.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or = Nothing
        ''' <summary>
        ''' OpenBracket writes "(" before this condition and CloseBracket writes ")" after it;
        ''' matching the pairs across the filter list is up to the caller.
        ''' </summary>
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Only used for Contains filters, where it is the word joiner GetSearchQuery uses between
        ''' search words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub
        ''' <summary>
        ''' Unless the caller overrides them, the condition joins with And, takes no brackets, and
        ''' joins Contains words with And.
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
    ''' One order-by entry; GetSortQuery writes the columns in list order, each in square brackets.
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
    ''' One row of the view; any field whose column was not selected, or was DBNull, keeps its
    ''' default of 0 or "".
    ''' </summary>
    Public Class View_WebAccess_Supplierinfo
        Public OrderByName As Long
        Public Name As String = ""
        Public Serial As Integer
        Public Status As Integer
        Public Branch As Integer
        Public Climit As Decimal
        Public LastTransDatex As Integer
        Public Balance As Decimal
    End Class
#End Region

#Region "Properties"
    Private TimeOut_ As Integer = 30
    Public Property TimeOut() As Integer
        Get
            Return TimeOut_
        End Get
        Set(ByVal value As Integer)
            ' A zero or negative timeout falls back to 30 seconds; the value becomes the
            ' CommandTimeout in GetDataTable.
            If value <= 0 Then
                TimeOut_ = 30
            Else
                TimeOut_ = value
            End If
        End Set
    End Property
#End Region

#Region "Dispose Field"
    Private disposedValue As Boolean = False ' To detect redundant calls
#End Region

#Region "Constructors"

    ''' <summary>
    ''' The base class keeps the connection string, which GetDataTable reads back as ConStr when no
    ''' transaction is passed.
    ''' </summary>
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub

#End Region
#Region "Selections Functions"

    ''' <summary>
    ''' Returns table d0 with the rows; for a paged query it also returns table d1 with a single
    ''' RowsCount value. Cols must not be empty when paging with no sort columns, because the row
    ''' numbering may then fall back to Cols(0).
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim Query As New StringBuilder
        Dim SqlParams As New List(Of SqlParameter)
        ' Paging happens only when a RowNumber range is passed and enabled; a disabled range
        ' behaves like no range.
        Dim IsTopSearch As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then IsTopSearch = True
        End If
        With Query
            'Selected Columns
            If IsTopSearch Then
                ' In paged mode ResultsCount is not applied here but on the outer select from the
                ' CTE.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' For example, ResultsCount 5 with Name and Serial gives "select  top 5
                ' Name,Serial," before the trailing comma is removed.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            For Each Col As EnumColumns In Cols
                ' The member name is compared rather than the value, and * is written with the
                ' same trailing comma as any other column.
                If Col.ToString = "AllColumns" Then '***** add fields for select * 
                    .Append("*").Append(",")
                Else '***** add fields 
                    .Append(GetColumnName(Col)).Append(",")
                End If
            Next
            ' if is Top search & Rownumber == true there is no sortedcolumns then take the sorted column serial
            'when there is no sorted column take the first column
            If IsTopSearch Then

                ' The trailing comma left by the column loop separates the last column from this
                ' Row_number expression.
                .Append("Row_number() over ( order by ")
                Dim SortExist As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery always starts with " order by " when sort columns exist, so
                        ' cutting that prefix leaves only the column list for the over() clause,
                        ' e.g. "[Name] desc,[Serial]".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortExist = False
                    End If
                Else
                    SortExist = False
                End If

                ' EnumColumns has a Serial member, so with no sort columns the row numbering
                ' orders by serial, unless a group by leaves serial out.
                If Not SortExist Then
                    Dim ColsNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColsNames.Length - 1
                        ' Inside a grouped query, serial can be used for ordering only if it is
                        ' also a group-by column; otherwise the first selected column is used.
                        If ColsNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortExist = True
                            Exit For
                        End If
                    Next
                    If Not SortExist Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")

            Else
                ' Only the non-paged path has a trailing comma to drop, because in the paged path
                ' the RowNumber alias comes last.
                .Remove(.Length - 1, 1)
            End If
            ' Because this condition always opens the where clause, Getfilters output can start
            ' directly with " and " or " or ".
            .Append(" From [View_WebAccess_Suppliers] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters appends each parameter it creates to SqlParams, and those are attached to
            ' the command below.
            .Append(Getfilters(Filters, SqlParams))
            ' add group by clause
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                ' Drops the comma after the last group-by column.
                .Remove(.Length - 1, 1)
            End If
            If Not IsTopSearch Then
                ' This is an empty string when there are no sort columns and RandomResults is
                ' False, so the query is left unordered.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else 'add rowsCount
                ' The paged query runs as two statements over the same CTE: the page, then a
                ' count. For rows 11 to 20 it reads "with tbl as (select ..., Row_number() over (
                ' order by [Name]) as 'RowNumber' From ... )select * from tbl where RowNumber
                ' between 11 and 20 order by RowNumber;with tbl as (...)select count(*) as RowsCount from tbl".
                .Append(")select ")
                ' The snapshot is taken before top is added, so the count statement counts every
                ' filtered row regardless of ResultsCount or the page range.
                Dim QueryUntilNow As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")

                ' Enable is always true on this path. Both bounds are written as integer literals
                ' and are inclusive, so 11 and 20 return up to ten rows.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue)) 'Rowcount
                .Append(" order by RowNumber")
                ' The second statement produces a second result set, which Fill turns into the
                ' second table.
                .Append(";").Append(QueryUntilNow).Append(" count(*) as RowsCount from tbl")
                QueryUntilNow = Nothing
            End If
        End With
        Dim Ds As New DataSet("D")
        Dim Cn As SqlConnection = Nothing
        ' Without a transaction a new connection is built from ConStr; with one, the transaction's
        ' own connection is reused so the query runs inside it.
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(Me.ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Using Cmd As New SqlCommand(Query.ToString, Cn)
            Query = Nothing
            Cmd.CommandTimeout = TimeOut

            If SqlParams.Count > 0 Then
                For Each P As SqlParameter In SqlParams
                    Cmd.Parameters.Add(P)
                Next
                SqlParams.Clear()
            End If
            SqlParams = Nothing
            If Not IsNothing(DBTrans) Then
                ' SqlClient requires a command on a connection with a pending local transaction to
                ' carry that transaction.
                Cmd.Transaction = DBTrans
            End If
            Using DataAdapter As New SqlDataAdapter(Cmd)
                Try
                    ' Fill opens a closed connection and closes it afterwards, but leaves an
                    ' already-open transaction connection open. Each result set becomes its own
                    ' table, renamed here to d0, d1 and so on.
                    DataAdapter.Fill(Ds)
                    For i As Integer = 0 To Ds.Tables.Count - 1
                        Ds.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    ' Without a transaction the error is only logged, and the DataSet comes back
                    ' empty or partly filled; with a transaction it is rethrown as a new Exception
                    ' carrying the full error text.
                    LogError(ex, " ::View_WebAccess_Suppliers.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return Ds
    End Function

    '''  ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns List of View_WebAccess_Supplier objects Filled with their data
    ''' </summary>
    ''' <param name="Cols"></param>
    ''' <param name="Filters"></param>
    ''' <param name="RowNumber">This param is used to get a range of objects </param>
    ''' <param name="ResultsCount">This param is used to get first N of objects</param>
    ''' <param name="SortColumns">Set of Cols to sort with ...You can Sort a col desc</param>
    ''' <remarks>
    ''' </remarks>
    '''  ---------------------------------------------------------------------------------------
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of View_WebAccess_Supplierinfo)

        Dim View_WebAccess_SupplierList As New List(Of View_WebAccess_Supplierinfo)
        Try
            ' Runs GetDataTable with no random order and no transaction. If that query failed, the
            ' DataSet has no tables, so Tables(0) throws and the catch below returns Nothing.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows

                Dim View_WebAccess_SupplierObj As New View_WebAccess_Supplierinfo
                ' Only requested columns are copied; AllColumns has no case here, so a list
                ' holding only AllColumns yields objects with every field left at its default.
                For Each Col As EnumColumns In Cols '**** Fill Only Result cols
                    Select Case Col
                        Case EnumColumns.OrderByName
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                ' A DBNull value leaves the field at its default rather than
                                ' failing the conversion.
                                View_WebAccess_SupplierObj.OrderByName = CLng(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Name
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Name = CStr(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Serial = CInt(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Status = CInt(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Branch
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Branch = CInt(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Climit
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Climit = CDec(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.LastTransDatex
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.LastTransDatex = CInt(dr(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Balance
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                View_WebAccess_SupplierObj.Balance = CDec(dr(GetColumnName(Col)))
                            End If

                    End Select
                Next
                View_WebAccess_SupplierList.Add(View_WebAccess_SupplierObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: View_WebAccess_Suppliers.GetListDataObj")
            ' Callers therefore get Nothing on failure and an empty list when the query matched no
            ' rows.
            View_WebAccess_SupplierList = Nothing
        End Try
        Return View_WebAccess_SupplierList
    End Function
#End Region

#Region "Select Single Object"

    '''  ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns only one View_WebAccess_Supplier
    ''' </summary>
    ''' <param name="OrderByName"></param>
    ''' <param name="Name"></param>
    ''' <param name="Serial"></param>
    ''' <param name="Status"></param>
    ''' <param name="Branch"></param>
    ''' <param name="Climit"></param>
    ''' <param name="LastTransDatex"></param>
    ''' <param name="Balance"></param>
    ''' <remarks>
    ''' </remarks>
    '''  ---------------------------------------------------------------------------------------
    Public Function GetObject(ByVal OrderByName As Long, ByVal Name As String, ByVal Serial As Integer, ByVal Status As Integer, ByVal Branch As Integer, ByVal Climit As Decimal, ByVal LastTransDatex As Integer, ByVal Balance As Decimal) As View_WebAccess_Supplierinfo

        ' No database access happens here: the object is built purely from the arguments.
        Dim ViewObj As New View_WebAccess_Supplierinfo
        With ViewObj
            .OrderByName = OrderByName
            .Name = Name
            .Serial = Serial
            .Status = Status
            .Branch = Branch
            .Climit = Climit
            .LastTransDatex = LastTransDatex
            .Balance = Balance
        End With
        Return ViewObj
    End Function
#End Region

#Region "Select Single Value"


    '''  ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Get the Sql Col Name
    ''' </summary>
    ''' <param name="Col"></param>
    ''' <remarks>
    ''' </remarks>
    '''  ---------------------------------------------------------------------------------------
    Public Function GetColumnName(ByVal Col As View_WebAccess_Suppliers_DAO.EnumColumns) As String
        ' AllColumns and NoColumnName both map to an empty string; any value not listed falls back
        ' to its enum name.
        Select Case Col
            Case EnumColumns.OrderByName
                Return "OrderByName"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Climit
                Return "Climit"
            Case EnumColumns.LastTransDatex
                Return "LastTransDatex"
            Case EnumColumns.Balance
                Return "Balance"
            Case EnumColumns.NoColumnName
                Return ""
            Case EnumColumns.AllColumns
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function
#End Region


    ' You can use DBTrans to call this function binding with transaction 
#Region "Private Functions"
    ''' <summary>
    ''' Returns " order by [Name] desc,[Serial],newid()" for Name descending, Serial ascending and
    ''' RandomResults True; it returns an empty string when there are no sort columns and
    ''' RandomResults is False.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Q As New StringBuilder
        With Q
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Coll As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Coll.Column)).Append("]").Append(IIf(Coll.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If Q.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' With no sort columns, random order alone produces the clause. The paged path
                    ' never reaches this text, because it calls here only when sort columns exist.
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Q.ToString
    End Function
    '''  ---------------------------------------------------------------------------------------
    ''' <summary>
    ''' Returns the query of the where condition 
    ''' </summary>
    ''' <param name="Filters"></param>
    ''' <param name="PList"></param>
    ''' <remarks>
    ''' </remarks>
    '''  ---------------------------------------------------------------------------------------
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        ' Writes each active filter as join word, optional "(", column, operator, value and
        ' optional ")". Values either go into PList as named parameters or are written straight
        ' into the text, depending on DataType.
        Dim Q As New StringBuilder()
        If Not IsNothing(Filters) Then
            Dim ParamsNames As List(Of String) = New List(Of String)()
            Dim PName As String = ""
            With Q
                Dim Fine As Boolean = True
                For Each filter As Criteria In Filters
                    Fine = True
                    ' A RangeValues filter whose range is disabled is skipped entirely, including
                    ' its And/Or and any bracket it carries, so the brackets around it must still
                    ' balance without it.
                    If filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(filter.KeyValue) Then
                        Fine = DirectCast(filter.KeyValue, RangeInfo).Enable
                    End If
                    If Fine Then
                        Select Case filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_ ' Do Nothing 
                        End Select
                        Select Case filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        ' For Contains, the operator text comes first and wraps both the column
                        ' and the value, giving the shape operator(column, @param).
                        If filter.Operation = EnumOperation.Contains Then
                            .Append(GetOperation(filter.Operation)).Append("(")
                        End If

                        ' With NoColumnName nothing is written before the operator, so the
                        ' condition is only the operator and the value.
                        If filter.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(filter.ColName)) '***** Column Name 
                        End If

                        Select Case filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation ' dont add any operand to the column
                            Case Else
                                .Append(GetOperation(filter.Operation))
                        End Select
                        '**** Here it saves the parameters Starting with the "@" signe 
                        Select Case filter.DataType
                            Case EnumDataType.Txt
                                ' Text parameters are named after the column, e.g. @Name, with a
                                ' suffix if that name is already used in this query.
                                PName = GetSqlParameterName(ParamsNames, GetColumnName(filter.ColName))
                                If filter.Operation = EnumOperation.Contains Then
                                    PList.Add(New SqlParameter("@" & PName, GetSearchQuery(filter.KeyValue.ToString, filter.ContainsType)))
                                Else
                                    PList.Add(New SqlParameter("@" & PName, filter.KeyValue.ToString))
                                End If
                                ' A Like filter's value is wrapped in % on both sides.
                                If filter.Operation = EnumOperation.Like_ Then .Append("'%'+@").Append(PName).Append("+'%'") Else .Append("@").Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' The integer list is written into the SQL text as returned by
                                ' GetSerialsStrFromList, not as a parameter.
                                .Append(GetSerialsStrFromList(CType(filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Integers are written as literals, and DBNull is written as the
                                ' keyword null.
                                If IsDBNull(filter.KeyValue) Then .Append("null") Else .Append(CInt(filter.KeyValue))
                            Case EnumDataType.RangeValues
                                ' this to make sure that the filter not used as the Report.Enable is false then don't use the filteration values
                                If Fine Then
                                    With CType(filter.KeyValue, RangeInfo)
                                        ' A range produces two parameters, e.g. "@FromBalance And
                                        ' @ToBalance"; the operator written before them comes from
                                        ' the filter's Operation.
                                        PName = GetSqlParameterName(ParamsNames, "From" & GetColumnName(filter.ColName))
                                        PList.Add(New SqlParameter("@" & PName, CObj(.FromValue)))
                                        Q.Append("@").Append(PName).Append(" And ")
                                        PName = GetSqlParameterName(ParamsNames, "To" & GetColumnName(filter.ColName))
                                        PList.Add(New SqlParameter("@" & PName, CObj(.ToValue)))
                                        Q.Append("@").Append(PName)
                                    End With
                                End If
                            Case EnumDataType.No_DATA 'No Data
                            Case Else
                                ' Every other data type is passed as a parameter named P plus the
                                ' column, e.g. @PStatus.
                                PName = GetSqlParameterName(ParamsNames, "P" & GetColumnName(filter.ColName))
                                PList.Add(New SqlParameter("@" & PName, CObj(filter.KeyValue)))
                                .Append("@").Append(PName)
                        End Select
                        If filter.Operation = EnumOperation.Contains Then
                            .Append(")")
                        End If

                        Select Case filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If ' end of Fine
                Next
            End With
            ParamsNames = Nothing
        End If
        Return Q.ToString
    End Function

    ''' <summary>
    ''' If the Parameter Name for the Sql statement is already used then this modify it for example add '1' to the end
    ''' </summary>
    ''' <param name="ColName"> The Column name that already have a parameter name in the sql statement</param>
    ''' <remarks></remarks>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        ' Adds one "1" per collision, so three filters on Name get Name, Name1 and Name11. The
        ' chosen name is recorded in ParamsNames, which Getfilters shares across all its filters.
        Dim TheName As String = ColName
        If ParamsNames.Contains(ColName) Then
            TheName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return TheName
    End Function

    ''' <summary>
    ''' Splits on spaces, dropping empty words, and joins words with And or Or. Words from an opening quote to a
    ''' closing quote are joined with near, so `"big red" car` with And_ becomes `"big near red" And
    ''' car`.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Q As New StringBuilder()
        ' Runs of spaces produce no empty words, so empty or blank input returns an empty string.
        Dim words As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim InsidePhrase As Boolean = False
        With Q
            While i < words.Length
                If i <> 0 Then
                    If InsidePhrase Then
                        ' Inside a phrase, near is skipped when either neighbour is a lone quote,
                        ' so `" big red "` becomes `" big near red "`.
                        If (Not words(i - 1) = """") And (Not words(i) = """") Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A word with two quotes ("red") opens and closes its own phrase.
                If (words(i).Length - words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    InsidePhrase = Not InsidePhrase
                End If

                Q.Append(words(i))

                i += 1
            End While
        End With
        Return Q.ToString
    End Function

    ''' <summary>
    ''' Removes the listed words, every single digit and single letter as whole words,
    ''' ignoring case, then collapses whitespace: "the red car" becomes "red car".
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Dim noiseWordsPattern As String = "\s?\b(?:" +
       "about|1|after|2|all|also|3|an|4|and|5|" +
       "another|6|any|7|are|8|as|9|at|0|be|$|" +
       "because|been|before|being|between|both|but|by|came|" +
       "can|come|could|did|do|does|each|else|for|from|get|" +
       "got|has|had|he|have|her|here|him|himself|his|how|" +
       "if|in|into|is|it|its|just|like|make|many|me|" +
       "might|more|most|much|must|my|never|no|now|of|on|" +
       "only|or|other|our|out|over|re|said|same|see|should|" +
       "since|so|some|still|such|take|than|that|the|their|" +
       "them|then|there|these|" +
       "they|this|those|through|to|too|under|up|use|very|" +
       "want|was|way|we|well|were|what|when|where|which|" +
       "while|who|will|with|would|you|your|" +
        "a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z" +
    ")\b\s?"
        ' The optional \s? on each side consumes one neighbouring space, and a single space is put
        ' back in its place, so words on both sides stay separated.
        Dim t1 As String = System.Text.RegularExpressions.Regex.Replace(s, noiseWordsPattern, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Removals can leave runs of spaces, which are collapsed here before trimming; "the red
        ' car" becomes " red car" and then "red car".
        Dim t2 As String = System.Text.RegularExpressions.Regex.Replace(t1, "\s+", " ")
        Return t2.Trim
    End Function
#End Region

#Region "Dispose"
    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' No connection or command is held between calls, so disposing only clears DataObj;
        ' disposedValue makes repeat calls do nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Dispose(True) does the cleanup, and the object is then removed from the finalization
        ' queue.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
