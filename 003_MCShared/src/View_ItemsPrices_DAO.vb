' Reads rows from the SQL Server view View_ItemsPrices by building a SELECT statement at run time
' from the caller's choice of columns, filters, sorting, grouping and paging. GetDataTable
' assembles the SQL text, taking the filter clause and its SqlParameter list from Getfilters, the
' ORDER BY from GetSortQuery and each column name from GetColumnName. It then fills a DataSet,
' either on a new connection or on the connection of a transaction the caller passes in.
' GetListDataObj runs the same query and copies each row into a View_ItemsPriceInfo.
' GetSqlParameterName keeps parameter names unique within one query, and GetSearchQuery rewrites
' the search text of Contains filters.
Imports MC_Shared.BL
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions

Public Class View_ItemsPrices_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' One field per column of the view. GetListDataObj sets only the fields for the columns that
    ''' were requested and that are not DBNull, so every other field keeps its default of 0 or "".
    ''' </summary>
    Public Class View_ItemsPriceInfo
        Public Serial As Integer
        Public Startdatetime As Integer
        Public Enddatetime As Integer
        Public Itemcode As Integer
        Public Status As Integer
        Public Price As Decimal
        Public Fromqty As Decimal
        Public Toqty As Decimal
        Public Packname As String = ""
        Public Discount As Decimal
        Public Offertype As Integer
        Public Name As String = ""
        Public Supplier As Integer
        Public Maingroup As Integer
        Public Subgroup As Integer
        Public ItemMainCode As String = ""
        Public ItemStatus As Integer
        Public C1 As Integer
        Public C2 As Integer
    End Class
    ''' <summary>
    ''' One condition in a filter list. Getfilters reads the list in order and joins the conditions
    ''' into SQL, so the order of the list and the open and close bracket markers together decide
    ''' how the conditions are grouped.
    ''' </summary>
    Public Class Criteria

        '-----------------------------------------------------------------
        ''' <summary>
        ''' View_ItemsPrices Col name to be filterd
        ''' </summary>
        ''' <remarks></remarks>
        Public ColName As EnumColumns = Nothing
        '-----------------------------------------------------------------
        ''' <summary>
        ''' to deifne type of Column before reading from DB
        ''' </summary>
        ''' <remarks></remarks>
        Public DataType As EnumDataType = Nothing
        '-----------------------------------------------------------------
        ''' <summary>
        ''' The Value for the condition
        ''' </summary>
        ''' <remarks></remarks>
        Public KeyValue As Object = New Object()
        '-----------------------------------------------------------------
        ''' <summary>
        ''' Filteration Condition
        ''' </summary>
        ''' <remarks></remarks>
        Public Operation As EnumOperation = Nothing
        '-----------------------------------------------------------------
        ''' <summary>
        ''' to Define if the condition is and/or  or nothing
        ''' </summary>
        ''' <remarks></remarks>
        Public ConditionType As EnumCondition_And_Or = Nothing
        '-----------------------------------------------------------------
        ''' <summary>
        ''' Here to define the start and end of condition brackets  ( )
        ''' </summary>
        ''' <remarks></remarks>
        Public Position As EnumConditionPosition = Nothing
        '-----------------------------------------------------------------
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every field at its initializer. The enum fields keep their zero value and
        ''' KeyValue holds a bare Object until the caller sets it.
        ''' </summary>
        Sub New()

        End Sub

        ''' <summary>
        ''' When omitted, the condition is joined with And_, has no brackets, and a Contains search
        ''' joins its words with And_.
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
    End Class

    ''' <summary>
    ''' One ORDER BY entry. GetSortQuery writes the column name in square brackets and adds " desc"
    ''' when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    Private DataObj As View_ItemsPriceInfo = Nothing
    Public Enum EnumDeleteView_ItemsPrice
        Error_ = 0
        Success = 1
    End Enum

    'Enumerator for Columns Name  
    Public Enum EnumColumns

        ''' <summary>
        ''' Besides naming the columns, this enum is scanned by name in GetDataTable, which looks
        ''' for "serial" as a default row-number order.
        ''' </summary>
        Serial
        Startdatetime
        Enddatetime
        Itemcode
        Status
        Price
        Fromqty
        Toqty
        Packname
        Discount
        Offertype
        Name
        Supplier
        Maingroup
        Subgroup
        ItemMainCode
        ItemStatus
        C1
        C2
        ''' <summary>
        ''' Marks a condition with no column, such as a bare bracket. GetColumnName maps it to ""
        ''' and Getfilters writes no column name for it.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Hands both values to SoftexDAO. When no transaction is given, GetDataTable opens its
    ''' connection from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        '---------------------------------------------------------------- 
        MyBase.New(_ConStr, _DBName)

    End Sub

    ''' <summary>
    ''' Returns a DataSet whose tables are renamed d0, d1 and so on. Without paging there is one
    ''' table of rows. With an enabled RowNumber range there are two tables: d0 holds the page and
    ''' d1 holds a single RowsCount value with the total number of matching rows. Without a
    ''' transaction, a failed query is logged and an empty or partly filled DataSet is returned.
    ''' With a transaction, the failure is thrown again.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim sb As New StringBuilder
        Dim SqlParam As New List(Of SqlParameter)
        Dim IsRange As Boolean = False
        ' Paging is used only when a RangeInfo is passed and its Enable flag is set. Otherwise the
        ' plain SELECT path is taken.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable = True Then
            IsRange = True
        End If
        With sb
            '-----------------------------------------------------------------
            'To select Range of Rows 
            If IsRange Then
                ' The paged form wraps the query in a CTE named tbl so that the outer SELECT can
                ' filter on the computed RowNumber column.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Outside paging, ResultsCount becomes TOP n on the only SELECT. Zero or a
                ' negative value means no limit.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            '-----------------------------------------------------------------
            'To fill Columns that will be returned 
            For Each col As EnumColumns In Cols
                ' Each column is followed by a comma. In paging mode the Row_number expression
                ' comes after the last comma. Otherwise the final comma is removed further down.
                .Append(GetColumnName(col)).Append(",")
            Next
            '-----------------------------------------------------------------
            'if Row Range is requested  
            If IsRange Then
                .Append("Row_number() over ( order by ")
                Dim OrderByFlag As Boolean = True
                If Not IsNothing(SortColumns) AndAlso (SortColumns.Count > 0) Then
                    ' GetSortQuery returns text starting with " order by ". That prefix is cut off
                    ' so that only the column list, and newid() when RandomResults is set, goes
                    ' inside OVER(). For example, Price descending yields "[Price] desc".
                    .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    OrderByFlag = False
                End If
                '---------------------------------------------------------  
                If OrderByFlag = False Then
                    'if no sort then order based  on serila column if exists else order according to first column passed  
                    Dim Arr As String() = [Enum].GetNames(GetType(EnumColumns))
                    ' EnumColumns has a Serial member, so this loop finds it, and row numbers
                    ' follow serial whenever no sort columns are given and serial is grouped or
                    ' no group by is used.
                    For i = 0 To Arr.Length - 1
                        If Arr(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderByFlag = True
                            Exit For
                        End If
                    Next
                    ' When grouping leaves Serial out, ordering by serial would not be allowed in
                    ' a grouped query, so the first requested column is used instead. Cols must
                    ' therefore hold at least one column.
                    If OrderByFlag = False Then .Append(GetColumnName(Cols(0)))
                End If
                ' In paging mode the trailing comma before this expression is needed, so nothing
                ' is removed here.
                .Append(") as 'RowNumber'")
            Else
                ' Removes the comma after the last column in the plain SELECT.
                .Remove(.Length - 1, 1)
            End If
            ' "where 0 = 0" is always true, so every filter that Getfilters writes can begin with
            ' " and " or " or " without a special case for the first one.
            .Append(" From [View_ItemsPrices] where 0 = 0 ")
            '---------------------------------------------------------  
            'To add query filters 
            .Append(Getfilters(Filters, SqlParam))
            ' The GROUP BY columns are written after the filters and before any ORDER BY. The
            ' selected columns must be compatible with them, or SQL Server rejects the query.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each GBCol As EnumColumns In GroupBy
                    .Append(GetColumnName(GBCol)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not IsRange Then
                ' In the plain SELECT the ORDER BY is appended last. It is empty when there are no
                ' sort columns and RandomResults is False.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Captures everything from "with tbl as (" up to and including ")select ". Reusing
                ' it after the ";" repeats the same CTE, so the second statement can count the
                ' matching rows.
                Dim Innersql As String = (sb.ToString)
                If ResultsCount > 0 Then
                    ' In paging mode TOP limits only the page statement, not the count.
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both bounds are inclusive. A range of 11 to 20 returns up to ten rows,
                    ' numbered by the OVER() order above.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                '--------------------------------------------------------- 
                'to return total results count 
                .Append(" order by RowNumber")
                ' The result is two statements, "…select * from tbl where RowNumber between 11 and
                ' 20 order by RowNumber;with tbl as (…)select  count(*) as RowsCount from tbl".
                ' They fill two tables.
                .Append(";").Append(Innersql).Append(" count(*) as RowsCount from tbl")
                Innersql = Nothing
                '--------------------------------------------------------- 
            End If
        End With
        Dim MyDS As New DataSet("D")
        Dim DBCon As SqlConnection = Nothing
        ' Without a transaction a new connection is created. SqlDataAdapter.Fill opens a closed
        ' connection itself and closes it again afterwards. With a transaction, its own connection
        ' and the transaction are used so the read takes part in it.
        If IsNothing(DBTrans) Then
            DBCon = New SqlConnection(ConStr)
        Else
            DBCon = DBTrans.Connection()
        End If
        Using SqlCommand As New SqlCommand(sb.ToString(), DBCon)
            sb = Nothing
            ' Moves the parameters that Getfilters built into the command. Their @names match the
            ' placeholders in the SQL text.
            If SqlParam.Count > 0 Then
                For Each item As SqlParameter In SqlParam
                    SqlCommand.Parameters.Add(item)
                Next
                SqlParam.Clear()
            End If
            SqlParam = Nothing
            If Not IsNothing(DBTrans) Then SqlCommand.Transaction = DBTrans
            Using SqlDA As New SqlDataAdapter(SqlCommand)
                Try
                    SqlDA.Fill(MyDS)
                    ' The adapter names its tables Table, Table1 and so on. Renaming them to d0,
                    ' d1 gives callers fixed names.
                    For z = 0 To MyDS.Tables.Count - 1
                        MyDS.Tables(z).TableName = "d" & z
                    Next
                Catch ex As Exception
                    ' Without a transaction the error is only logged, and the caller gets back
                    ' whatever the DataSet holds.
                    LogError(ex, " ::View_ItemsPrices.GetDataTable")
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try

            End Using
        End Using
        Return MyDS
    End Function

    ''' <summary>
    ''' Runs GetDataTable with RandomResults left False and maps the first table, which is the page
    ''' when paging is used, into objects. Each requested column is read from the row by name. If
    ''' anything fails, including a DataSet with no tables when Tables(0) is read, the error is
    ''' logged and Nothing is returned instead of a list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of View_ItemsPriceInfo)

        Dim RetList As New List(Of View_ItemsPriceInfo)
        Try
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim xInfo As New View_ItemsPriceInfo
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            ' DBNull is skipped, so the field keeps its default. A NULL in the
                            ' view therefore reads as 0 or "".
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Serial = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Startdatetime
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Startdatetime = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Enddatetime
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Enddatetime = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Itemcode = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Status = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Price
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Price = CDec(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Fromqty
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Fromqty = CDec(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Toqty
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Toqty = CDec(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Packname
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Packname = CStr(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Discount
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Discount = CDec(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Offertype
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Offertype = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Name
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Name = CStr(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Supplier
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Supplier = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Maingroup
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Maingroup = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.Subgroup
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.Subgroup = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.ItemMainCode
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.ItemMainCode = CStr(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.ItemStatus
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.ItemStatus = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.C1
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.C1 = CInt(Row(GetColumnName(col)))
                            End If
                        Case EnumColumns.C2
                            If Not IsDBNull(Row(GetColumnName(col))) Then
                                xInfo.C2 = CInt(Row(GetColumnName(col)))
                            End If
                    End Select
                Next
                RetList.Add(xInfo)
            Next
        Catch ex As Exception
            LogError(ex, " :: View_ItemsPrices.GetListDataObj")
            RetList = Nothing
        End Try
        Return RetList
    End Function

    ''' <summary>
    ''' Builds an info object purely from its arguments, with no database access.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Startdatetime As Integer, ByVal Enddatetime As Integer, ByVal Itemcode As Integer, ByVal Status As Integer, ByVal Price As Decimal, ByVal Fromqty As Decimal, ByVal Toqty As Decimal, ByVal Packname As String, ByVal Discount As Decimal, ByVal Offertype As Integer, ByVal Name As String, ByVal Supplier As Integer, ByVal Maingroup As Integer, ByVal Subgroup As Integer, ByVal ItemMainCode As String, ByVal ItemStatus As Integer, ByVal C1 As Integer, ByVal C2 As Integer) As View_ItemsPriceInfo

        Dim XInfo As New View_ItemsPriceInfo
        With XInfo
            .Serial = Serial
            .Startdatetime = Startdatetime
            .Enddatetime = Enddatetime
            .Itemcode = Itemcode
            .Status = Status
            .Price = Price
            .Fromqty = Fromqty
            .Toqty = Toqty
            .Packname = Packname
            .Discount = Discount
            .Offertype = Offertype
            .Name = Name
            .Supplier = Supplier
            .Maingroup = Maingroup
            .Subgroup = Subgroup
            .ItemMainCode = ItemMainCode
            .ItemStatus = ItemStatus
            .C1 = C1
            .C2 = C2
        End With
        Return XInfo
    End Function

    'to return Columns name based on there field type 
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Returns the view's column name for each enum member, as used in SELECT, GROUP BY, ORDER
        ' BY, filters and when reading DataRow values.
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Startdatetime : Return "Startdatetime"
            Case EnumColumns.Enddatetime : Return "Enddatetime"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Price : Return "Price"
            Case EnumColumns.Fromqty : Return "Fromqty"
            Case EnumColumns.Toqty : Return "Toqty"
            Case EnumColumns.Packname : Return "Packname"
            Case EnumColumns.Discount : Return "Discount"
            Case EnumColumns.Offertype : Return "Offertype"
            Case EnumColumns.Name : Return "Name"
            Case EnumColumns.Supplier : Return "Supplier"
            Case EnumColumns.Maingroup : Return "Maingroup"
            Case EnumColumns.Subgroup : Return "Subgroup"
            Case EnumColumns.ItemMainCode : Return "ItemMainCode"
            Case EnumColumns.ItemStatus : Return "ItemStatus"
            Case EnumColumns.C1 : Return "C1"
            Case EnumColumns.C2 : Return "C2"
            Case EnumColumns.NoColumnName : Return ""
            ' Reached only for a value outside the listed members, such as a number cast to the
            ' enum. Its name or number is used as text.
            Case Else : Return Col.ToString()
        End Select

    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause. For example, Price descending followed by Name with
    ''' RandomResults gives " order by [Price] desc,[Name],newid()". With no sort columns, random
    ''' order alone gives " order by newid() ". With neither, it returns "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each OrderCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(OrderCol.Column)).Append("]").Append(IIf(OrderCol.IsDesc = True, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults = True Then
                ' A non-empty builder means an ORDER BY has already been written, so newid()
                ' becomes the last tie-breaker instead of starting a new clause.
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
            Return sb.ToString()
        End With

    End Function

    ''' <summary>
    ''' Writes one piece of SQL per condition in list order: connector, open bracket, Contains
    ''' opening, column, operator, value, Contains closing, close bracket. The parameters it creates
    ''' are added to PList. ParamsNames is new for each call, so parameter names are unique within
    ''' one query. Nothing in Filters gives "".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim strFilter As String = ""
        Dim sb As New StringBuilder
        If Not IsNothing(Filters) Then
            Dim ParamsNames As New List(Of String)
            strFilter = "               'Column name to be filtered"
            With sb
                Dim IsValid As Boolean = True  'range valid 
                For Each Filter As Criteria In Filters

                    IsValid = True
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        ' A disabled range drops the whole condition, together with its connector
                        ' and any bracket it carries. A list that relies on that condition to open
                        ' or close a bracket then loses that bracket.
                        IsValid = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If IsValid = True Then
                        '---------------------------------------------------------
                        '1: to check if And or OR or Nothing
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            ' Empty_ writes no connector. This suits a condition that directly
                            ' follows an open bracket written by an earlier entry.
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        '---------------------------------------------------------
                        '2: to check if (  ) bracket open or close
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case Filter.Operation
                            ' For Contains, the operator text from GetOperation and "(" come
                            ' before the column, giving the form op(column, @param).
                            Case EnumOperation.Contains : .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        '3: to check if column name is No_Column for case space ( ( or ) )
                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        '4: operation set if =  > < <> or Contains
                        Select Case Filter.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else : .Append(GetOperation(Filter.Operation))
                        End Select
                        '5: setup Value
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter. Two filters on Name
                                ' become @Name and @Name1.
                                strFilter = GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName))
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' For Contains, the search text is first rewritten by
                                        ' GetSearchQuery, so its And, Or and near words reach SQL
                                        ' Server as part of the parameter value.
                                        PList.Add(New SqlParameter("@" & strFilter, GetSearchQuery(Filter.KeyValue.ToString(), Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & strFilter, Filter.KeyValue.ToString()))
                                End Select
                                .Append("@").Append(strFilter)
                            Case EnumDataType.ListOfInteger
                                ' A list of integers is turned into text by GetSerialsStrFromList
                                ' and written straight into the SQL rather than passed as a
                                ' parameter.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                If IsDBNull(Filter.KeyValue) Then
                                    ' A DBNull key writes the literal null into the SQL.
                                    .Append("null")
                                Else
                                    ' An integer is written into the SQL text as a number, not as
                                    ' a parameter. A value that cannot be converted with CInt
                                    ' throws here.
                                    .Append(CInt(Filter.KeyValue))
                                End If
                            Case EnumDataType.RangeValues
                                If IsValid Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' A range writes both bounds as parameters joined by And;
                                        ' on Price they give "@Price And @Price1".
                                        PList.Add(New SqlParameter("@" & GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName)), .FromValue))
                                        PList.Add(New SqlParameter("@" & GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName)), .ToValue))
                                        sb.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            ' No_DATA writes no value. Together with NoColumnName and
                            ' NO_Operation, this lets an entry carry only a connector or a
                            ' bracket.
                            Case EnumDataType.No_DATA
                            Case Else
                                strFilter = GetSqlParameterName(ParamsNames, GetColumnName(Filter.ColName))
                                ' Any other data type passes KeyValue unchanged as the parameter
                                ' value.
                                PList.Add(New SqlParameter("@" & strFilter, Filter.KeyValue))
                                .Append("@").Append(strFilter)
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Appends "1" again and again until the name is new, and records the name it returns. Price,
    ''' Price and Price give Price, Price1 and Price11. The list is passed ByRef and is changed in
    ''' place.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        '----------------------------------------------------------------
        'return unique col name based on duplicated column
        Dim retname As String = ColName
        If ParamsNames.Contains(ColName) Then
            retname = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        '----------------------------------------------------------------
        Return retname
    End Function
    ''' <summary>
    ''' Builds the search text for a Contains filter. Words are split on spaces, empty entries dropped,
    ''' and joined with And or Or per ContainsType; any other ContainsType adds no separator. Inside a quoted
    ''' phrase, words are joined with " near ". With And_, red "big box" lid becomes red And "big
    ''' near box" And lid.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Repeated spaces give no empty words, so "a   b" has exactly two words and gets one
        ' separator.
        Dim Strarr As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim Quot As Boolean = False
        Dim sb As New StringBuilder
        With sb
            Do While (i < Strarr.Length)
                If i <> 0 Then
                    If Quot = True Then
                        ' No near is written next to a word that is a lone quote. With And_, the
                        ' words ", big, box, " become "big near box" with the quotes attached, not
                        ' a near joined to a quote.
                        If Not (Strarr(i - 1) = """") And Not (Strarr(i) = """") Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' Any token containing an odd number of quotes toggles the phrase state, whether
                ' the quote opens or closes the phrase.
                If (Strarr(i).Length - Strarr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If Quot = True Then
                        Quot = False
                    Else
                        Quot = True
                    End If
                End If
                ' Words are appended unchanged, quotes included. Only separators are added between
                ' them.
                sb.Append(Strarr(i))
                i += 1
            Loop
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits, in any letter case, from s.
    ''' Each match is replaced by one space. Spaces are then collapsed and the ends trimmed, so "The
    ''' red box of 5" becomes "red box".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim noise As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|" & _
          "being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|" & _
          "his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|" & _
          "our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|" & _
          "those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|" & _
          "your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' The optional \s? on both sides lets a match take one adjacent space with it. The space
        ' put back keeps the words on either side apart.
        Dim clean_s As String = Regex.Replace(s, noise, " ", RegexOptions.IgnoreCase)

        ' Change spaces
        clean_s = Regex.Replace(clean_s, "\s+", " ")
        ' Trim removes the single space left by a match at either end.
        Return clean_s.Trim()
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Runs its cleanup only on the first call. Later calls find disposedValue set and do
        ' nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to call a finalizer for this object, since disposal has already
        ' run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
