' Builds parameterised SELECT statements against the Docs_View view, runs them, and maps the rows
' into Docs_ViewInfo objects. GetDataTable assembles the column list, the WHERE fragment from
' Getfilters, an optional GROUP BY and the ordering from GetSortQuery. In row-range mode it
' returns a page of rows plus a second result set holding the total count. Filter values mostly
' travel as @fN parameters gathered in a list and moved onto the command just before it runs.
' GetListDataObj sits on top of GetDataTable, and GetColumnName supplies the SQL name used in
' every clause and in row lookups.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.Common
Imports System.Data.SqlClient
''' <summary>
''' Holds no open connection between calls. Each query builds its own connection from ConStr unless
''' a transaction is passed in, so the only instance state is the DataObj field and the disposed
''' flag.
''' </summary>
Public Class Docs_View_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region " VARAIABLES & KEYS "
    ''' <summary>
    ''' Holds the row object GetListDataObj is filling at the moment. It is instance state that
    ''' outlives the call and is cleared only by Dispose.
    ''' </summary>
    Private DataObj As Docs_ViewInfo = Nothing
    Dim disposedValue As Boolean = False        ' To detect redundant calls
    Public Enum EnumDeleteDocs_View As Integer
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' The columns of Docs_View this class can select, filter, sort or group on. Serial has value
    ''' 0, so CType(Nothing, EnumColumns) in the Criteria and SortColumn defaults means Serial. A
    ''' new member gets its own name from GetColumnName through Case Else. It still needs a field in
    ''' Docs_ViewInfo and a case in GetListDataObj before its value reaches objects.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Store
        Itemcode
        Qty
        Price
        Document
        C1
        C2
        Salestaxes
        Movetext
        Batchno
        Discount
        Discountprecentage
        Remarks
        Qty2
        Packsize
        Packcode
        Worker
        DocumentCode
        Doctype
        DocumentSideCode
        Scode
        DocumentSalesMan
        Hasmovement
        Pos
        Servernow
        Coin
        Coinrate
        ItemName
        Code
        ItemSupplier
        ItemMainGroup
        ItemSubGroup
        ItemStatus
        ItemBasicPackSize
        ItemPartno
        ItemWeight
        ItemVolume
        ItemTreeGroup
        Isproduct
        Israw
        Itemgroup3
        Itemgroup4
        Itemhasbatchno
        Itemtype
        DocumentCC
        DocumentActivity
        DocumentInventorySideCode
        DocumentVehicle
        DocumentShift
        DocumentDocClass
        DocumentDueDate
        DocumentRemarks
        InventorySideCode
        BaseDocumentSerial
        BaseDocumentCode
        ''' <summary>
        ''' Maps to an empty name, so Getfilters writes no column and a criterion can carry only a
        ''' connector, bracket, operator or value.
        ''' </summary>
        NoColumnName
    End Enum
#End Region
#Region " INTERFACE "
    ''' <summary>
    ''' Connection string and database name go to SoftexDAO. GetDataTable later reads the connection
    ''' string back through ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#Region " DAOs "
    ''' <summary>
    ''' Returns a DataSet named D whose tables are renamed d0, d1 and so on. Without an enabled
    ''' RowNumber it runs one SELECT, capped by ResultsCount when above zero and ordered by
    ''' SortColumns and by newid() if RandomResults is set. With an enabled RowNumber it numbers the
    ''' rows in a CTE and returns rows FromValue to ToValue as d0, and the total count in column
    ''' RowsCount as d1. With DBTrans the query runs on that transaction's connection and failures
    ''' are rethrown. Without it, failures are only logged.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        ' The SQL text is built in one pass. It is set to Nothing once the command holds a copy.
        Dim Query As New System.Text.StringBuilder
        ' Filled by Getfilters with @f0, @f1 and so on, in the order the values appear in the
        ' WHERE text.
        Dim ParamsList As New List(Of SqlParameter)
        Dim IsRange As Boolean = False

        ' Range mode is chosen only when a RangeInfo is given and enabled. A disabled one behaves
        ' like Nothing.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            IsRange = True
        End If
        #Region " BUILD QUERY "

        With Query
            If IsRange Then
                ' Range mode wraps the select in a CTE named tbl so the outer query can filter on
                ' the row-number column. ResultsCount is then applied to the outer select instead
                ' of here.
                .Append("with tbl as (select ")
            Else
                .Append("select ")

                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Each column is written with a trailing comma. Range mode uses the last comma before
            ' the Row_number column, and plain mode strips it further down.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If IsRange Then
                .Append("Row_number() over ( order by ")

                Dim HasOrder As Boolean = True
                ' GetSortQuery returns text that starts with " order by ", and that prefix is cut
                ' so only the column list goes inside over(). Example: one SortColumn(Qty, True)
                ' gives " order by [Qty] desc", and "[Qty] desc" is appended. In range mode
                ' RandomResults counts only when at least one sort column is given.
                If Not IsNothing(SortColumns) AndAlso SortColumns.Count > 0 Then
                    .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    HasOrder = False
                End If

                ' With no sort columns, rows are numbered by serial. The exception is a GROUP BY
                ' that leaves Serial out, since SQL Server then requires the ordering column to be
                ' grouped. The name search always finds serial in EnumColumns, so the GroupBy test
                ' alone decides the outcome.
                If HasOrder = False Then

                    'look for serial column
                    Dim colsname As String() = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To colsname.Length - 1
                        If colsname(i).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasOrder = True
                            Exit For
                        End If
                    Next

                    ' Fallback when GroupBy excludes Serial: rows are numbered by the first
                    ' requested column, so Cols needs at least one entry on this path.
                    If HasOrder = False Then
                        'default to the first column
                        .Append(GetColumnName(Cols(0)))
                    End If

                End If

                ' The alias RowNumber is what the outer where and order by refer to. It also comes
                ' back as an extra column in d0.
                .Append(") as 'RowNumber'")

            Else
                ' Drops the trailing comma after the last column in plain mode.
                .Remove(.Length - 1, 1)
            End If

            ' "where 0 = 0" is always true. It lets every fragment from Getfilters begin with its
            ' own " and " or " or ".
            .Append(" From [Docs_View] where 0 = 0 ")

            'FILL WHERE STATEMENT
            .Append(Getfilters(Filters, ParamsList))

            ' GROUP BY uses the same names as the select list. SQL Server accepts the query only
            ' if every selected column that is not aggregated appears here.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next

                .Remove(.Length - 1, 1)
            End If

            ' GetSortQuery returns nothing when there are no sort columns and RandomResults is
            ' False, which leaves the row order to the server.
            If Not IsRange Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' rangestr captures everything built so far, from "with tbl as (" through ")select
                ' ", so it can be replayed as a second statement that counts rows instead of
                ' returning them.
                Dim rangestr As String = Query.ToString()
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' FromValue and ToValue are converted to Integer and written into the text as
                ' digits, not as parameters, so both must convert to Integer.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If
                .Append(" order by RowNumber")
                ' Example: Cols {Serial, Qty}, range 11 to 20, no filters or sort gives "with tbl
                ' as (select Serial,Qty,Row_number() over ( order by serial) as 'RowNumber' From
                ' [Docs_View] where 0 = 0 )select  * from tbl where RowNumber between 11 and 20
                ' order by RowNumber;" followed by the same CTE and "select  count(*) as RowsCount
                ' from tbl". The count ignores ResultsCount and the range, so it gives all
                ' matching rows.
                .Append(";").Append(rangestr).Append(" count(*) as RowsCount from tbl")
                rangestr = Nothing
            End If

        End With

        ' Stays empty if the fill fails, so a failure outside a transaction shows up as a DataSet
        ' with no tables or only the ones already filled.
        Dim oDS As New DataSet("D")
        Dim Cmd As SqlCommand = Nothing
        Dim DA As SqlDataAdapter = Nothing
        Dim CN As SqlConnection = Nothing
        ' Without a transaction a new, closed connection is created, and SqlDataAdapter.Fill opens
        ' and closes it around the query. With a transaction, that transaction's own connection is
        ' reused.
        If IsNothing(DBTrans) Then
            CN = New SqlConnection(ConStr)
        Else
            CN = DBTrans.Connection
        End If

        ' The command takes the finished text. Using then disposes it whether or not the fill
        ' succeeds.
        Cmd = New SqlCommand(Query.ToString(), CN)

        Using Cmd
            Query = Nothing
            ' Parameters built by Getfilters are moved onto the command and the list is emptied. A
            ' SqlParameter can belong to only one command's collection at a time.
            If ParamsList.Count > 0 Then
                For Each p As SqlParameter In ParamsList
                    Cmd.Parameters.Add(p)
                Next
                ParamsList.Clear()
            End If
            ParamsList = Nothing

            ' SqlCommand refuses to execute on a connection with a pending local transaction
            ' unless its Transaction property names that transaction.
            If Not IsNothing(DBTrans) Then
                Cmd.Transaction = DBTrans
            End If
            DA = New SqlDataAdapter(Cmd)
            Try
                ' Fill creates one table per result set: two in range mode, one in plain mode.
                DA.Fill(oDS)

                ' Renaming gives callers fixed table names, d0 and d1, whatever Fill assigned.
                For i As Integer = 0 To oDS.Tables.Count - 1
                    oDS.Tables(i).TableName = "d" & i
                Next
            Catch ex As Exception
                ' Failures are logged in both modes. Only inside a transaction is a new exception
                ' thrown, carrying the original's full text. Without a transaction, execution
                ' falls through and returns whatever oDS holds.
                LogError(ex, " ::Docs_View.GetDataTable")
                If Not IsNothing(DBTrans) Then
                    Throw New Exception(ex.ToString())
                End If
            Finally
                ' The adapter is disposed even when Fill throws. The connection is not disposed
                ' here.
                If DA Is Nothing = False Then
                    DA.Dispose()
                End If
            End Try
        End Using

        Return oDS

        #End Region
    End Function
    ''' <summary>
    ''' Runs GetDataTable with no random order and no transaction, then turns each row of the first
    ''' table into a new Docs_ViewInfo. Only the columns in Cols are copied. Other fields, and any
    ''' column holding DBNull, keep their defaults: 0, empty text, or DateTime's default. Returns an
    ''' empty list when no rows match and Nothing when anything fails, including a GetDataTable
    ''' failure that left no tables.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Docs_ViewInfo)

        Dim ListOfDataObjs As New List(Of Docs_ViewInfo)

        Try

            ' Tables(0) is d0. In range mode that is the page, and the count table is never read.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                ' A fresh object is made for each row, so list entries never share state. The
                ' DataObj field only points at the latest one.
                DataObj = New Docs_ViewInfo

                ' Values are read by the same name GetColumnName put in the select list, so that
                ' method alone keeps query and mapping in step.
                For Each Col As EnumColumns In Cols
                    ' A column with no case here, such as NoColumnName, is selected but never
                    ' copied.
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Serial = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        ' Movedate is read as an Integer, not a date. If the view returns another
                        ' type, CType throws and the whole call returns Nothing.
                        Case EnumColumns.Movedate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Movedate = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Store
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Store = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Itemcode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Qty
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Qty = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Price
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Price = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Document
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Document = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.C1
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.C1 = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.C2
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.C2 = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Salestaxes
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Salestaxes = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Movetext = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.Batchno
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Batchno = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.Discount
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Discount = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Discountprecentage
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Discountprecentage = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Remarks = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.Qty2
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Qty2 = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Packsize
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Packsize = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.Packcode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Packcode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Worker
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Worker = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentCode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentCode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Doctype
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Doctype = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentSideCode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentSideCode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Scode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentSalesMan
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentSalesMan = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Hasmovement
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Hasmovement = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Pos
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Pos = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        ' Servernow is the only column converted to DateTime.
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Servernow = CType(Row(GetColumnName(Col)), DateTime)
                            End If
                        Case EnumColumns.Coin
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Coin = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Coinrate = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.ItemName
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemName = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.Code
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Code = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.ItemSupplier
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemSupplier = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.ItemMainGroup
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemMainGroup = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.ItemSubGroup
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemSubGroup = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.ItemStatus
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemStatus = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.ItemBasicPackSize
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemBasicPackSize = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.ItemPartno
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemPartno = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.ItemWeight
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemWeight = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.ItemVolume
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemVolume = CType(Row(GetColumnName(Col)), Decimal)
                            End If
                        Case EnumColumns.ItemTreeGroup
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.ItemTreeGroup = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Isproduct
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Isproduct = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Israw
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Israw = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Itemgroup3
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Itemgroup3 = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Itemgroup4
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Itemgroup4 = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Itemhasbatchno
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Itemhasbatchno = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.Itemtype
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.Itemtype = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentCC
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentCC = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentActivity
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentActivity = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentInventorySideCode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentInventorySideCode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentVehicle
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentVehicle = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentShift
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentShift = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentDocClass
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentDocClass = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        ' DocumentDueDate is converted to Integer like Movedate, not to a date.
                        Case EnumColumns.DocumentDueDate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentDueDate = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.DocumentRemarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.DocumentRemarks = CType(Row(GetColumnName(Col)), String)
                            End If
                        Case EnumColumns.InventorySideCode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.InventorySideCode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.BaseDocumentSerial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.BaseDocumentSerial = CType(Row(GetColumnName(Col)), Integer)
                            End If
                        Case EnumColumns.BaseDocumentCode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                DataObj.BaseDocumentCode = CType(Row(GetColumnName(Col)), Integer)
                            End If
                    End Select
                Next

                ' The object is added only after all the requested columns have been copied into
                ' it.
                ListOfDataObjs.Add(DataObj)
            Next

        Catch ex As Exception
            LogError(ex, " :: Docs_View.GetListDataObj")
            ' Any exception throws away the rows already built. Callers must test for Nothing as
            ' well as for an empty list.
            ListOfDataObjs = Nothing
        End Try
        Return ListOfDataObjs
    End Function
    ''' <summary>
    ''' Builds a Docs_ViewInfo purely from its arguments, with no database access, copying each
    ''' argument into the field of the same name. Arguments follow EnumColumns order, so calls that
    ''' pass arguments by position must keep that order. String arguments passed as Nothing stay
    ''' Nothing, unlike the empty-text defaults a new object starts with.
    ''' </summary>
    Public Function GetObject( _
                    ByVal Serial As Integer, _
                    ByVal Movedate As Integer, _
                    ByVal Store As Integer, _
                    ByVal Itemcode As Integer, _
                    ByVal Qty As Decimal, _
                    ByVal Price As Decimal, _
                    ByVal Document As Integer, _
                    ByVal C1 As Integer, _
                    ByVal C2 As Integer, _
                    ByVal Salestaxes As Decimal, _
                    ByVal Movetext As String, _
                    ByVal Batchno As String, _
                    ByVal Discount As Decimal, _
                    ByVal Discountprecentage As Decimal, _
                    ByVal Remarks As String, _
                    ByVal Qty2 As Decimal, _
                    ByVal Packsize As Decimal, _
                    ByVal Packcode As Integer, _
                    ByVal Worker As Integer, _
                    ByVal DocumentCode As Integer, _
                    ByVal Doctype As Integer, _
                    ByVal DocumentSideCode As Integer, _
                    ByVal Scode As Integer, _
                    ByVal DocumentSalesMan As Integer, _
                    ByVal Hasmovement As Integer, _
                    ByVal Pos As Integer, _
                    ByVal Servernow As DateTime, _
                    ByVal Coin As Integer, _
                    ByVal Coinrate As Decimal, _
                    ByVal ItemName As String, _
                    ByVal Code As String, _
                    ByVal ItemSupplier As Integer, _
                    ByVal ItemMainGroup As Integer, _
                    ByVal ItemSubGroup As Integer, _
                    ByVal ItemStatus As Integer, _
                    ByVal ItemBasicPackSize As Integer, _
                    ByVal ItemPartno As String, _
                    ByVal ItemWeight As Decimal, _
                    ByVal ItemVolume As Decimal, _
                    ByVal ItemTreeGroup As Integer, _
                    ByVal Isproduct As Integer, _
                    ByVal Israw As Integer, _
                    ByVal Itemgroup3 As Integer, _
                    ByVal Itemgroup4 As Integer, _
                    ByVal Itemhasbatchno As Integer, _
                    ByVal Itemtype As Integer, _
                    ByVal DocumentCC As Integer, _
                    ByVal DocumentActivity As Integer, _
                    ByVal DocumentInventorySideCode As Integer, _
                    ByVal DocumentVehicle As Integer, _
                    ByVal DocumentShift As Integer, _
                    ByVal DocumentDocClass As Integer, _
                    ByVal DocumentDueDate As Integer, _
                    ByVal DocumentRemarks As String, _
                    ByVal InventorySideCode As Integer, _
                    ByVal BaseDocumentSerial As Integer, _
                    ByVal BaseDocumentCode As Integer _
     ) As Docs_ViewInfo

        Dim oDataObj As New Docs_ViewInfo
        With oDataObj
            .Serial = Serial
            .Movedate = Movedate
            .Store = Store
            .Itemcode = Itemcode
            .Qty = Qty
            .Price = Price
            .Document = Document
            .C1 = C1
            .C2 = C2
            .Salestaxes = Salestaxes
            .Movetext = Movetext
            .Batchno = Batchno
            .Discount = Discount
            .Discountprecentage = Discountprecentage
            .Remarks = Remarks
            .Qty2 = Qty2
            .Packsize = Packsize
            .Packcode = Packcode
            .Worker = Worker
            .DocumentCode = DocumentCode
            .Doctype = Doctype
            .DocumentSideCode = DocumentSideCode
            .Scode = Scode
            .DocumentSalesMan = DocumentSalesMan
            .Hasmovement = Hasmovement
            .Pos = Pos
            .Servernow = Servernow
            .Coin = Coin
            .Coinrate = Coinrate
            .ItemName = ItemName
            .Code = Code
            .ItemSupplier = ItemSupplier
            .ItemMainGroup = ItemMainGroup
            .ItemSubGroup = ItemSubGroup
            .ItemStatus = ItemStatus
            .ItemBasicPackSize = ItemBasicPackSize
            .ItemPartno = ItemPartno
            .ItemWeight = ItemWeight
            .ItemVolume = ItemVolume
            .ItemTreeGroup = ItemTreeGroup
            .Isproduct = Isproduct
            .Israw = Israw
            .Itemgroup3 = Itemgroup3
            .Itemgroup4 = Itemgroup4
            .Itemhasbatchno = Itemhasbatchno
            .Itemtype = Itemtype
            .DocumentCC = DocumentCC
            .DocumentActivity = DocumentActivity
            .DocumentInventorySideCode = DocumentInventorySideCode
            .DocumentVehicle = DocumentVehicle
            .DocumentShift = DocumentShift
            .DocumentDocClass = DocumentDocClass
            .DocumentDueDate = DocumentDueDate
            .DocumentRemarks = DocumentRemarks
            .InventorySideCode = InventorySideCode
            .BaseDocumentSerial = BaseDocumentSerial
            .BaseDocumentCode = BaseDocumentCode
        End With
        ' Assigning to the function name sets the value the function returns.
        GetObject = oDataObj
    End Function
    ''' <summary>
    ''' The single source of SQL column names for the select list, GROUP BY, ORDER BY, the filter
    ''' text and GetListDataObj's row lookups. Each named member maps to its own name. A value
    ''' outside the enum falls to Case Else, which returns Col.ToString(). Names go into the SQL
    ''' text as they are and are bracketed only in GetSortQuery.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String

        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Qty
                Return "Qty"
            Case EnumColumns.Price
                Return "Price"
            Case EnumColumns.Document
                Return "Document"
            Case EnumColumns.C1
                Return "C1"
            Case EnumColumns.C2
                Return "C2"
            Case EnumColumns.Salestaxes
                Return "Salestaxes"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Batchno
                Return "Batchno"
            Case EnumColumns.Discount
                Return "Discount"
            Case EnumColumns.Discountprecentage
                Return "Discountprecentage"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Qty2
                Return "Qty2"
            Case EnumColumns.Packsize
                Return "Packsize"
            Case EnumColumns.Packcode
                Return "Packcode"
            Case EnumColumns.Worker
                Return "Worker"
            Case EnumColumns.DocumentCode
                Return "DocumentCode"
            Case EnumColumns.Doctype
                Return "Doctype"
            Case EnumColumns.DocumentSideCode
                Return "DocumentSideCode"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.DocumentSalesMan
                Return "DocumentSalesMan"
            Case EnumColumns.Hasmovement
                Return "Hasmovement"
            Case EnumColumns.Pos
                Return "Pos"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.ItemName
                Return "ItemName"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.ItemSupplier
                Return "ItemSupplier"
            Case EnumColumns.ItemMainGroup
                Return "ItemMainGroup"
            Case EnumColumns.ItemSubGroup
                Return "ItemSubGroup"
            Case EnumColumns.ItemStatus
                Return "ItemStatus"
            Case EnumColumns.ItemBasicPackSize
                Return "ItemBasicPackSize"
            Case EnumColumns.ItemPartno
                Return "ItemPartno"
            Case EnumColumns.ItemWeight
                Return "ItemWeight"
            Case EnumColumns.ItemVolume
                Return "ItemVolume"
            Case EnumColumns.ItemTreeGroup
                Return "ItemTreeGroup"
            Case EnumColumns.Isproduct
                Return "Isproduct"
            Case EnumColumns.Israw
                Return "Israw"
            Case EnumColumns.Itemgroup3
                Return "Itemgroup3"
            Case EnumColumns.Itemgroup4
                Return "Itemgroup4"
            Case EnumColumns.Itemhasbatchno
                Return "Itemhasbatchno"
            Case EnumColumns.Itemtype
                Return "Itemtype"
            Case EnumColumns.DocumentCC
                Return "DocumentCC"
            Case EnumColumns.DocumentActivity
                Return "DocumentActivity"
            Case EnumColumns.DocumentInventorySideCode
                Return "DocumentInventorySideCode"
            Case EnumColumns.DocumentVehicle
                Return "DocumentVehicle"
            Case EnumColumns.DocumentShift
                Return "DocumentShift"
            Case EnumColumns.DocumentDocClass
                Return "DocumentDocClass"
            Case EnumColumns.DocumentDueDate
                Return "DocumentDueDate"
            Case EnumColumns.DocumentRemarks
                Return "DocumentRemarks"
            Case EnumColumns.InventorySideCode
                Return "InventorySideCode"
            Case EnumColumns.BaseDocumentSerial
                Return "BaseDocumentSerial"
            Case EnumColumns.BaseDocumentCode
                Return "BaseDocumentCode"
            ' The empty name is what lets Getfilters write a criterion with no column.
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString()
        End Select

    End Function
#End Region

#End Region
#Region " REUSED FUNCTIONs "

    ''' <summary>
    ''' Builds the ORDER BY clause from the list, bracketing each name and adding desc only where
    ''' IsDesc is set. Example: {SortColumn(Qty, True), SortColumn(Serial)} gives " order by [Qty]
    ''' desc,[Serial]". With RandomResults it becomes " order by [Qty] desc,[Serial],newid()". With
    ''' no columns and no random order it returns empty text.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim strQuery As New StringBuilder
        With strQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort column.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                ' newid() after real sort columns only shuffles rows that tie on them. On its own
                ' it randomises the whole order.
                If strQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return strQuery.ToString()
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim StrWhere As New StringBuilder
        If Not IsNothing(Filters) Then
            With StrWhere
                Dim FillCriteria As Boolean = True
                For Each c As Criteria In Filters
                    FillCriteria = True

                    ' A RangeValues criterion whose RangeInfo is disabled is dropped entirely,
                    ' connector and brackets included. Any bracket it would have opened or closed
                    ' is therefore lost too.
                    If c.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(c.KeyValue) Then
                        FillCriteria = DirectCast(c.KeyValue, RangeInfo).Enable
                    End If

                    If FillCriteria Then

                        ' The connector comes before any bracket, so And_ with OpenBracket writes
                        ' " and (". Empty_ writes no connector.
                        Select Case c.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case c.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        ' Contains is written in function form, operation text then "(column,
                        ' value)". Every other operation goes between column and value. Example:
                        ' Criteria(ItemName, Txt, "red car", Contains) appends " and ", then
                        ' GetOperation(Contains), then "(ItemName, @f0)", with @f0 holding "red
                        ' And car".
                        Select Case c.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(c.Operation)).Append("(")
                        End Select

                        Select Case c.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(c.ColName))
                        End Select

                        Select Case c.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' With NO_Operation nothing is written between the column and the
                            ' value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(c.Operation))
                        End Select

                        Select Case c.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter from AddFilterParameter, numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Select Case c.Operation
                                    Case EnumOperation.Contains
                                        ' KeyValue must not be Nothing here. Contains text is first rewritten by GetSearchQuery.
                                        .Append(AddFilterParameter(GetSearchQuery(c.KeyValue.ToString(), c.ContainsType), PList))
                                    Case Else : .Append(AddFilterParameter(c.KeyValue.ToString(), PList))
                                End Select
                            ' GetSerialsStrFromList turns the integer list into text that goes
                            ' straight into the SQL, not through a parameter.
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(c.KeyValue))
                            ' The Int value is converted with CType and written as digits, so a
                            ' value that does not convert throws here. Example: Criteria(Store,
                            ' Int, 5, op) gives " and Store", the operator text, then "5".
                            Case EnumDataType.Int : .Append(CType(c.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If FillCriteria Then
                                    ' Both bounds become parameters joined by " And ", for example
                                    ' "@f1 And @f2" when one parameter already exists. The
                                    ' operation text written before them supplies the rest of the
                                    ' comparison.
                                    Dim range As RangeInfo = DirectCast(c.KeyValue, RangeInfo)
                                    StrWhere.Append(AddFilterParameter(range.FromValue, PList)).Append(" And ").Append(AddFilterParameter(range.ToValue, PList))
                                    range = Nothing
                                End If
                            ' No_DATA writes no value text.
                            Case EnumDataType.No_DATA
                            ' Any other data type goes in as a parameter whose SQL type
                            ' SqlParameter infers from the value.
                            Case Else : .Append(AddFilterParameter(c.KeyValue, PList))
                        End Select

                        Select Case c.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case c.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If

                Next
            End With
        End If

        Return StrWhere.ToString()
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByVal PList As List(Of SqlParameter)) As String
        Dim Name As String = "@f" & PList.Count.ToString()
        PList.Add(New SqlParameter(Name, Value))
        Return Name
    End Function
    ''' <summary>
    ''' Splits on spaces and joins the words with And, Or or nothing, according to
    ''' ContainsType. Inside a double-quoted phrase words are joined with " near " instead, unless
    ''' either neighbour is a lone quote. Example with And_: red "big car" blue gives red And "big
    ''' near car" And blue.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_) As String
        Dim StrBuild As New StringBuilder
        ' RemoveEmptyEntries makes runs of spaces count as one, and input with no words produces
        ' no text.
        Dim strArry() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Counter As Integer = 0
        Dim InFreeTExt As Boolean = False
        With StrBuild
            Do While Counter < strArry.Length
                If Counter <> 0 Then
                    If InFreeTExt Then
                        ' Lone quotes: red " big car " with And_ splits into red, ", big, car, "
                        ' and yields red And "big near car". The words beside each lone quote are
                        ' joined with nothing.
                        If Not strArry(Counter - 1) = """" And Not strArry(Counter) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            ' Any other value, Empty_ included, joins words with nothing, so red
                            ' car becomes redcar.
                            Case Else

                        End Select
                    End If
                End If

                ' A word with an odd number of quotes toggles phrase mode after its connector has
                ' been chosen, so the opening word gets the outer connector and the closing word
                ' gets " near ". A word holding two quotes does not toggle it.
                If (strArry(Counter).Length - strArry(Counter).Replace("""", "").Length) Mod 2 = 1 Then
                    If InFreeTExt Then
                        InFreeTExt = False
                    Else
                        InFreeTExt = True
                    End If
                End If

                ' The word is kept as typed, quotes included, so a phrase reaches the database
                ' still inside its quotes.
                StrBuild.Append(strArry(Counter))
                Counter += 1
            Loop
        End With

        Return StrBuild.ToString()
    End Function
    ''' <summary>
    ''' Removes common English words, single letters and single digits as whole words, ignoring
    ''' case. Each match is replaced with a space, then whitespace is collapsed and the result
    ''' trimmed. Example: "The red car" becomes "red car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Const noise As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both" & _
            "|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here" & _
            "|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such" & _
            "|take|than|that|the|their|them|then|there|these|" & _
            " they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' \s? on each side takes at most one neighbouring space, and the replacement is a space so
        ' the words on either side stay apart. The \b anchors keep a letter such as a from
        ' matching inside a longer word such as car.
        Dim ns As String = Regex.Replace(s, noise, " ", RegexOptions.IgnoreCase)
        ' Squeezes the double spaces left where noise words stood.
        ns = Regex.Replace(ns, "\s+", " ")
        Return ns.Trim()
    End Function
#End Region
    ''' <summary>
    ''' One row of Docs_View as plain public fields. String fields start as empty text, so a column
    ''' that was not selected or was DBNull reads as empty rather than Nothing. Numeric fields read
    ''' 0 in the same cases, so a stored 0 looks the same as a missing value.
    ''' </summary>
    Public Class Docs_ViewInfo
        Public Serial As Integer
        ''' <summary>
        ''' Held as an Integer, like DocumentDueDate. Only Servernow is a DateTime.
        ''' </summary>
        Public Movedate As Integer
        Public Store As Integer
        Public Itemcode As Integer
        Public Qty As Decimal
        Public Price As Decimal
        Public Document As Integer
        Public C1 As Integer
        Public C2 As Integer
        Public Salestaxes As Decimal
        Public Movetext As String = ""
        Public Batchno As String = ""
        Public Discount As Decimal
        Public Discountprecentage As Decimal
        Public Remarks As String = ""
        Public Qty2 As Decimal
        Public Packsize As Decimal
        Public Packcode As Integer
        Public Worker As Integer
        Public DocumentCode As Integer
        Public Doctype As Integer
        Public DocumentSideCode As Integer
        Public Scode As Integer
        Public DocumentSalesMan As Integer
        Public Hasmovement As Integer
        Public Pos As Integer
        Public Servernow As DateTime
        Public Coin As Integer
        Public Coinrate As Decimal
        Public ItemName As String = ""
        Public Code As String = ""
        Public ItemSupplier As Integer
        Public ItemMainGroup As Integer
        Public ItemSubGroup As Integer
        Public ItemStatus As Integer
        Public ItemBasicPackSize As Integer
        Public ItemPartno As String = ""
        Public ItemWeight As Decimal
        Public ItemVolume As Decimal
        Public ItemTreeGroup As Integer
        Public Isproduct As Integer
        Public Israw As Integer
        Public Itemgroup3 As Integer
        Public Itemgroup4 As Integer
        Public Itemhasbatchno As Integer
        Public Itemtype As Integer
        Public DocumentCC As Integer
        Public DocumentActivity As Integer
        Public DocumentInventorySideCode As Integer
        Public DocumentVehicle As Integer
        Public DocumentShift As Integer
        Public DocumentDocClass As Integer
        Public DocumentDueDate As Integer
        Public DocumentRemarks As String = ""
        Public InventorySideCode As Integer
        Public BaseDocumentSerial As Integer
        Public BaseDocumentCode As Integer
    End Class
    ''' <summary>
    ''' One filter term for Getfilters. The parameterless constructor leaves each enum field at its
    ''' zero member, which for ColName is Serial, so the fields that matter must be set before use.
    ''' ContainsType is read only for Txt criteria with the Contains operation.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = CType(Nothing, EnumColumns)
        Public DataType As EnumDataType = CType(Nothing, EnumDataType)
        ''' <summary>
        ''' Starts as a bare Object rather than Nothing. The Txt paths call ToString on it, and the
        ''' RangeValues path casts it to RangeInfo.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = CType(Nothing, EnumOperation)
        Public ConditionType As EnumCondition_And_Or = CType(Nothing, EnumCondition_And_Or)
        Public Position As EnumConditionPosition = CType(Nothing, EnumConditionPosition)
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The optional defaults give an And_ connector, no brackets and And_ joining for Contains
        ''' words. So Criteria(Store, Int, 5, op) needs only those four arguments to yield " and
        ''' Store", the operator text, then "5".
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry. GetSortQuery writes the column in brackets and adds " desc" when IsDesc
    ''' is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = CType(Nothing, EnumColumns)
        Public IsDesc As Boolean = False
        ''' <summary>
        ''' Without the second argument the column sorts ascending.
        ''' </summary>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#Region "IDisposable Support"

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only clears the DataObj reference; the disposing argument is not consulted. There is no
        ' connection or command to release, since GetDataTable disposes its own command and
        ' adapter. The flag makes any later call do nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing

        End If
        Me.disposedValue = True

    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)

        ' Tells the runtime not to finalize this object, since Dispose has already run.
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
