' Builds and runs parameterised SELECT statements against the View_WebAccess_Clients view, and
' turns the rows into View_WebAccess_Clientinfo objects. GetDataTable assembles the SQL text from
' the requested columns. It takes the WHERE fragment and its SqlParameters from Getfilters and the
' ORDER BY from GetSortQuery, and may add a GROUP BY. When paging is on, it wraps the query in a
' row-numbered CTE and adds a second count statement. It runs the batch on a new connection or on
' the caller's transaction. GetListDataObj calls GetDataTable and copies the first result table
' into info objects, one field per requested column. GetColumnName supplies every column name, and
' GetSqlParameterName keeps parameter names unique within one filter list.
Imports System.Text
Imports System.Data.SqlClient
Imports ActionsLog

Public Class View_WebAccess_Clients_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region " Class Members "

    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. Without paging there is one
    ''' table; with paging, d0 holds the page and d1 holds the total row count. Example without
    ''' paging: Cols {Name, Serial}, ResultsCount 10, and Name sorted descending give "select  top
    ''' 10 Name,Serial From [View_WebAccess_Clients] where 0 = 0  order by [Name] desc". If the fill
    ''' fails with no transaction, the error is logged and the DataSet comes back empty or partly
    ''' filled. Inside a transaction, it is rethrown as a new Exception carrying ex.ToString.
    ''' </summary>
    Public Function GetDataTable(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional RowNumber As RangeInfo = Nothing, Optional ResultsCount As Integer = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional RandomResults As Boolean = False, Optional GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim strBuilder As New System.Text.StringBuilder
        Dim PList As New List(Of SqlParameter)

        ' Paging is on only when a RangeInfo is passed and its Enable flag is set; a disabled
        ' RangeInfo behaves exactly like Nothing.
        Dim PageNumber_ As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                PageNumber_ = True
            End If
        End If

        With strBuilder
            If PageNumber_ Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, top is placed on the single select. With paging, it is added to
                ' the outer select over tbl instead, further down.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Every column is written with a trailing comma and AllColumns becomes "*". In paging
            ' mode that comma is needed before Row_number(); otherwise it is removed after the
            ' loop.
            For Each it As EnumColumns In Cols
                If it.ToString = "AllColumns" Then
                    .Append("*").Append(",")
                Else
                    .Append(GetColumnName(it)).Append(",")
                End If
            Next
            If PageNumber_ Then
                Dim IsOrder As Boolean = True
                .Append("Row_number() over ( order by ")
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns " order by [A],[B] desc". Cutting off its leading "
                        ' order by " leaves only the column list for the over() clause, plus
                        ' ",newid()" when RandomResults is set.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsOrder = False
                    End If
                Else
                    IsOrder = False
                End If
                If Not IsOrder Then
                    ' EnumColumns contains Serial, so row numbering without sort columns orders by
                    ' serial, unless a group by leaves serial out.
                    Dim strings() As String = System.Enum.GetNames(GetType(EnumColumns))
                    Dim f As Integer
                    For f = 0 To strings.Length - 1
                        If strings(f).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsOrder = True
                            Exit For
                        End If
                    Next
                    ' With no serial available, numbering falls back to the name of the first
                    ' requested column.
                    If Not IsOrder Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' "where 0 = 0" gives the filters a fixed condition to follow, because Getfilters
            ' starts each included condition with its own " and " or " or ".
            .Append(" From [View_WebAccess_Clients] where 0 = 0 ")
            .Append(Getfilters(Filters, PList))
            ' The GROUP BY list is written with commas, and the last comma is then removed.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each it As EnumColumns In GroupBy
                    .Append(GetColumnName(it)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not PageNumber_ Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' The batch repeats the CTE text captured here, so it becomes "with tbl as
                ' (...)select top N * from tbl where RowNumber between a and b order by RowNumber;with tbl as
                ' (...)select count(*) as RowsCount from tbl". Both statements share the same
                ' parameters, and the count covers every row of tbl, ignoring top and the page
                ' range.
                Dim tempstr As String = strBuilder.ToString()
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' Example: FromValue 11 and ToValue 20 give "where RowNumber between 11 and 20", a
                ' page of ten rows. Both bounds go through CInt, so they are written into the SQL
                ' text as literals rather than parameters.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(tempstr).Append(" count(*) as RowsCount from tbl")
                tempstr = Nothing
            End If
        End With
        Dim DS As New DataSet("D")
        Dim DBcon As SqlConnection = Nothing
        ' With no transaction, a fresh connection is built from ConStr. SqlDataAdapter.Fill opens
        ' a closed connection itself and closes it again afterwards, so no explicit Open is
        ' needed. With a transaction, the command must use that transaction's own connection.
        If IsNothing(DBTrans) Then
            DBcon = New SqlConnection(ConStr)
        Else
            DBcon = DBTrans.Connection
        End If
        Using DBCmd As New SqlCommand(strBuilder.ToString, DBcon)
            strBuilder = Nothing
            ' TimeOut is never below 1, because its setter turns zero or negative values into 30
            ' seconds.
            DBCmd.CommandTimeout = TimeOut
            ' All parameters collected by Getfilters are attached to this one command. In paging
            ' mode both statements in the batch share them, since the CTE text is repeated word
            ' for word.
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    DBCmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                DBCmd.Transaction = DBTrans
            End If
            Using Adabter As New SqlDataAdapter(DBCmd)
                Try
                    Adabter.Fill(DS)
                    ' Callers find results by these fixed names; in paging mode d0 is the page and
                    ' d1 is the single RowsCount row.
                    For i As Integer = 0 To DS.Tables.Count - 1
                        DS.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    SoftexDAO.LogError(ex, " ::View_WebAccess_Clients.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return DS
    End Function

    ''' <summary>
    ''' Reads only Tables(0), so in paging mode it gets the page rows and drops the count table. It
    ''' always asks for non-random order and runs outside any transaction. If GetDataTable fails,
    ''' its DataSet has no tables and Tables(0) throws. That exception, like any cast failure, is
    ''' logged and the method returns Nothing instead of a list.
    ''' </summary>
    Public Function GetListDataObj(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional RowNumber As RangeInfo = Nothing, Optional ResultsCount As Integer = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional GroupBy As List(Of EnumColumns) = Nothing) As List(Of View_WebAccess_Clientinfo)
        Dim ResultsList As New List(Of View_WebAccess_Clientinfo)
        Try
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim DataObj As New View_WebAccess_Clientinfo
                ' Only requested columns are copied; all other fields keep their defaults of 0 or
                ' "". AllColumns matches no case, so a request for AllColumns alone yields objects
                ' holding only defaults.
                For Each col As EnumColumns In Cols
                    ' Each case reads the column by the name GetColumnName gives it and skips
                    ' DBNull, so the field keeps its default. It converts with CType, and a value
                    ' that cannot convert to the field's type ends the whole method through the
                    ' Catch.
                    Select Case col
                        Case EnumColumns.OrderByMostRecentAdd
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.OrderByMostRecentAdd = CType(dr.Item(GetColumnName(col)), Long)
                            End If
                        Case EnumColumns.OrderByName
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.OrderByName = CType(dr.Item(GetColumnName(col)), Long)
                            End If
                        Case EnumColumns.Name
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Name = CType(dr.Item(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Serial = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Status = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Branch
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Branch = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.SalesManName
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.SalesManName = CType(dr.Item(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.SalesManID
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.SalesManID = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.CityID
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.CityID = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.CityName
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.CityName = CType(dr.Item(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.AreaID
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.AreaID = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.AreaName
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.AreaName = CType(dr.Item(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.CtypeID
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.CtypeID = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.CtypeName
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.CtypeName = CType(dr.Item(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.Climit
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Climit = CType(dr.Item(GetColumnName(col)), Decimal)
                            End If
                        Case EnumColumns.Paymenttype
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Paymenttype = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.LastTransDatex
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.LastTransDatex = CType(dr.Item(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Balance
                            If Not IsDBNull(dr.Item(GetColumnName(col))) Then
                                DataObj.Balance = CType(dr.Item(GetColumnName(col)), Decimal)
                            End If
                    End Select
                Next
                ResultsList.Add(DataObj)
            Next
        Catch expA As Exception
            SoftexDAO.LogError(expA, " :: View_WebAccess_Clients.GetListDataObj")
            ResultsList = Nothing
        End Try
        Return ResultsList
    End Function

    ''' <summary>
    ''' Builds an info object from the given values alone, without touching the database.
    ''' </summary>
    Public Function GetObject(OrderByMostRecentAdd As Long, OrderByName As Long, Name As String, Serial As Integer, Status As Integer, Branch As Integer, SalesManName As String, SalesManID As Integer, CityID As Integer, CityName As String, AreaID As Integer, AreaName As String, CtypeID As Integer, CtypeName As String, Climit As Decimal, Paymenttype As Integer, LastTransDatex As Integer, Balance As Decimal) As View_WebAccess_Clientinfo
        Dim DataObj As New View_WebAccess_Clientinfo
        With DataObj
            .OrderByMostRecentAdd = OrderByMostRecentAdd
            .OrderByName = OrderByName
            .Name = Name
            .Serial = Serial
            .Status = Status
            .Branch = Branch
            .SalesManName = SalesManName
            .SalesManID = SalesManID
            .CityID = CityID
            .CityName = CityName
            .AreaID = AreaID
            .AreaName = AreaName
            .CtypeID = CtypeID
            .CtypeName = CtypeName
            .Climit = Climit
            .Paymenttype = Paymenttype
            .LastTransDatex = LastTransDatex
            .Balance = Balance
        End With
        Return DataObj
    End Function

    ''' <summary>
    ''' The connection string and database name go straight to the base constructor; ConStr is what
    ''' GetDataTable uses when no transaction is passed.
    ''' </summary>
    Public Sub New(ConStr_ As String, DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub

    Private DataObj As View_WebAccess_Clientinfo = Nothing

    Private TimeOut_ As Integer = 30

    ''' <summary>
    ''' Command timeout in seconds for GetDataTable. Example: setting 0 or -5 stores 30, and setting
    ''' 60 stores 60.
    ''' </summary>
    Public Property TimeOut As Integer
        Get
            Return TimeOut_
        End Get
        Set(value As Integer)
            If value <= 0 Then
                TimeOut_ = 30
            Else
                TimeOut_ = value
            End If
        End Set
    End Property

    Public Enum EnumDeleteView_WebAccess_Client
        Error_ = 0
        Success = 1
    End Enum

#Region " Class Data Info objects "

    ''' <summary>
    ''' Holds one row of the view, with one field per EnumColumns value except AllColumns and
    ''' NoColumnName. Text fields start as "" rather than Nothing, so a column that was not
    ''' requested, or was null, still reads as an empty string.
    ''' </summary>
    Public Class View_WebAccess_Clientinfo
        Public OrderByMostRecentAdd As Long
        Public OrderByName As Long
        Public Name As String = ""
        Public Serial As Integer
        Public Status As Integer
        Public Branch As Integer
        Public SalesManName As String = ""
        Public SalesManID As Integer
        Public CityID As Integer
        Public CityName As String = ""
        Public AreaID As Integer
        Public AreaName As String = ""
        Public CtypeID As Integer
        Public CtypeName As String = ""
        Public Climit As Decimal
        Public Paymenttype As Integer
        Public LastTransDatex As Integer
        Public Balance As Decimal
    End Class

#End Region

#Region " Criteria "

    ''' <summary>
    ''' Describes one WHERE condition for Getfilters. ConditionType is the connector written before
    ''' the condition, and Position opens or closes a bracket around it. ContainsType decides how
    ''' the words of a Contains search are joined. KeyValue must match DataType: a RangeInfo for
    ''' RangeValues, a List(Of Integer) for ListOfInteger, and an Integer or DBNull for Int.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation = Nothing
        Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' By default a condition is joined with And, has no brackets, and joins Contains words
        ''' with And.
        ''' </summary>
        Public Sub New(Column As EnumColumns, DataType_ As EnumDataType, Value As Object, Operation_ As EnumOperation, Optional CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry, ascending unless IsDescending is set; GetSortQuery writes its column in
    ''' square brackets.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

#End Region

    ''' <summary>
    ''' Lists the view's columns plus two special values: AllColumns becomes "*" in the select list,
    ''' and NoColumnName lets a filter write no column at all. GetDataTable looks for the name
    ''' "serial" among these names when it needs a default row order.
    ''' </summary>
    Public Enum EnumColumns
        AllColumns
        OrderByMostRecentAdd
        OrderByName
        Name
        Serial
        Status
        Branch
        SalesManName
        SalesManID
        CityID
        CityName
        AreaID
        AreaName
        CtypeID
        CtypeName
        Climit
        Paymenttype
        LastTransDatex
        Balance
        NoColumnName
    End Enum

    ''' <summary>
    ''' Returns the view column name for a value. AllColumns and NoColumnName both give an empty
    ''' string, and any value with no case falls back to its enum name.
    ''' </summary>
    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.OrderByMostRecentAdd
                Return "OrderByMostRecentAdd"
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
            Case EnumColumns.SalesManName
                Return "SalesManName"
            Case EnumColumns.SalesManID
                Return "SalesManID"
            Case EnumColumns.CityID
                Return "CityID"
            Case EnumColumns.CityName
                Return "CityName"
            Case EnumColumns.AreaID
                Return "AreaID"
            Case EnumColumns.AreaName
                Return "AreaName"
            Case EnumColumns.CtypeID
                Return "CtypeID"
            Case EnumColumns.CtypeName
                Return "CtypeName"
            Case EnumColumns.Climit
                Return "Climit"
            Case EnumColumns.Paymenttype
                Return "Paymenttype"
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

    ''' <summary>
    ''' Example: Name descending then Serial gives " order by [Name] desc,[Serial]", and
    ''' RandomResults adds ",newid()". With no sort columns it returns " order by newid() " when
    ''' random and an empty string otherwise.
    ''' </summary>
    Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional RandomResults As Boolean = False) As String
        Dim strBuilder As New System.Text.StringBuilder
        With strBuilder
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each it As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(it.Column)).Append("]").Append(IIf(it.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If strBuilder.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return strBuilder.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim strBuilder As New System.Text.StringBuilder
        With strBuilder
            If Not IsNothing(Filters) Then
                Dim splist As New List(Of String)
                Dim paramName As String = ""

                Dim inc As Boolean = True
                For Each filter_ As Criteria In Filters
                    inc = True
                    ' A RangeValues filter whose RangeInfo is disabled is left out completely,
                    ' including its connector and brackets.
                    If filter_.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(filter_.KeyValue) Then
                            inc = CType(filter_.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If inc Then
                        Select Case filter_.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector at all.
                            Case EnumCondition_And_Or.Empty_

                        End Select
                        Select Case filter_.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case filter_.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(filter_.Operation)).Append("(")
                        End Select

                        Select Case filter_.ColName
                            ' NoColumnName writes no column name, so the condition is built from
                            ' the operation and value alone.
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(filter_.ColName))
                        End Select

                        Select Case filter_.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator between the column and the value.
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(filter_.Operation))
                        End Select
                        Select Case filter_.DataType
                            Case SoftexDAO.EnumDataType.Txt
                                ' The parameter is named after the column. A Contains value is
                                ' first rewritten by GetSearchQuery into a word query.
                                paramName = GetSqlParameterName(splist, GetColumnName(filter_.ColName))
                                Select Case filter_.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlParameter("@" & paramName, GetSearchQuery(filter_.KeyValue.ToString, filter_.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & paramName, filter_.KeyValue.ToString))
                                End Select
                                ' A Like value is wrapped in '%' on both sides. For example, value
                                ' abc on Name is sent as '%'+@Name+'%' with @Name = abc.
                                If filter_.Operation = EnumOperation.Like_ Then .Append("'%'+@").Append(paramName).Append("+'%'") Else .Append("@").Append(paramName)
                            Case SoftexDAO.EnumDataType.ListOfInteger
                                ' A list of integers is written into the SQL text as produced by
                                ' GetSerialsStrFromList, with no parameter.
                                .Append(GetSerialsStrFromList(CType(filter_.KeyValue, List(Of Integer))))
                            Case SoftexDAO.EnumDataType.Int
                                ' An Int value is written as a literal number, and DBNull is
                                ' written as the keyword null.
                                If IsDBNull(filter_.KeyValue) Then
                                    .Append("null")
                                Else
                                    .Append(CType(filter_.KeyValue, Integer))
                                End If
                            Case SoftexDAO.EnumDataType.RangeValues
                                If inc Then
                                    Dim e_ As RangeInfo = CType(filter_.KeyValue, RangeInfo)
                                    ' Range bounds get two parameters, for example @CityIDFrom and
                                    ' @CityIDTo, written as "@CityIDFrom And @CityIDTo".
                                    Dim fromName As String = GetSqlParameterName(splist, GetColumnName(filter_.ColName) & "From")
                                    Dim toName As String = GetSqlParameterName(splist, GetColumnName(filter_.ColName) & "To")
                                    PList.Add(New SqlParameter("@" & fromName, CObj(e_.FromValue)))
                                    PList.Add(New SqlParameter("@" & toName, CObj(e_.ToValue)))
                                    strBuilder.Append("@").Append(fromName).Append(" And ").Append("@").Append(toName)
                                    e_ = Nothing
                                End If
                            ' No_DATA writes no value.
                            Case SoftexDAO.EnumDataType.No_DATA

                            Case Else
                                ' Any other data type is passed as a parameter named after the
                                ' column plus "Value", for example @BalanceValue.
                                paramName = GetSqlParameterName(splist, GetColumnName(filter_.ColName) & "Value")
                                PList.Add(New SqlParameter("@" & paramName, CObj(filter_.KeyValue)))
                                .Append("@").Append(paramName)
                        End Select

                        Select Case filter_.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case filter_.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
                splist = Nothing
            End If
        End With
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Makes a name unique by adding "1" until it is unused, then records it. Example: asking for
    ''' Name three times returns Name, then Name1, then Name11. ParamsNames must not be Nothing.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ColName As String) As String
        Dim strName As String = ColName
        If ParamsNames.Contains(ColName) Then
            strName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return strName
    End Function

    ''' <summary>
    ''' Splits on spaces, dropping empty words, and joins the words with And or Or according to
    ''' ContainsType. Between a word holding an odd number of quotes and the next such word, the words are joined with
    ''' " near " instead. For example, red "big car" with And_ becomes red And "big near car".
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strBuilder As New System.Text.StringBuilder
        Dim x() As String = (Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries))
        Dim i As Integer = 0
        Dim b As Boolean = False

        With strBuilder
            While i < x.Length
                If i <> 0 Then
                    If b Then
                        ' Inside a quoted phrase, words are joined by " near ", unless one of the
                        ' two neighbours is a lone quote mark. In that case they are joined with
                        ' no separator, so a lone quote followed by big becomes a quote glued to
                        ' big.
                        If x(i - 1) <> """" And x(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' A ContainsType other than And_ or OR_ adds no separator, so the words
                        ' run together.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' Counts quote marks as the length lost when they are removed. An odd count, as in
                ' a word that opens or closes a phrase, switches the inside-phrase flag.
                If (x(i).Length - x(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If b Then
                        b = False
                    Else
                        b = True
                    End If
                End If
                strBuilder.Append(x(i))
                i += 1
            End While
        End With
        Return strBuilder.ToString
    End Function

    ''' <summary>
    ''' Removes each listed word, digit or single letter wherever it stands alone as a word,
    ''' ignoring case. Each match, together with one optional space on either side, becomes one
    ''' space. Whitespace runs are then collapsed and the ends trimmed. Example: "the red car"
    ''' becomes " red car" and finally "red car".
    ''' </summary>
    Public Function StripNoiseWords(s As String) As String

        Dim noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|" & _
                               "because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|" & _
                               "else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|" & _
                               "its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|" & _
                               "our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|" & _
                               "them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|" & _
                               "we|well|were|what|when|where|which|while|who|will|with|would|you|your|" & _
                               "a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        s = System.Text.RegularExpressions.Regex.Replace(s, _
                                                         noiseWords, _
                                                         " ", _
                                                         System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        s = System.Text.RegularExpressions.Regex.Replace(s, "\s+", " ")
        Return s.Trim
    End Function

#End Region

#Region " IDisposable things "

    ''' <summary>
    ''' Only the first call clears DataObj; after that, disposedValue is set and later calls change
    ''' nothing.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)

        If Not Me.disposedValue Then
            DataObj = Nothing
        End If

        Me.disposedValue = True
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

#Region " IDisposable Support "

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

#End Region

End Class
