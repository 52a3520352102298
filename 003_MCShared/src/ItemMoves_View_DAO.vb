' Builds T-SQL select statements against the ItemMoves_View view, runs them, and returns the rows
' either as a DataSet or as a list of ItemMoves_Viewinfo objects. GetDataTable puts the statement
' together in a StringBuilder from four inputs: a column list, a list of Criteria (which
' Getfilters turns into a where fragment plus SqlParameters), optional group by and sort columns
' (sorting comes from GetSortQuery), and either a top-N limit or a Row_number paging wrapper.
' GetListDataObj calls GetDataTable and copies each non-null cell into the typed field of the same
' name. GetColumnName converts EnumColumns values to column names for the select, filter, group
' and sort text. Parameter names stay unique within one query through GetSqlParameterName.
Imports System.Data.SqlClient
Imports System.Text
Imports MC_Shared.ItemMoves_View_DAO
''' <summary>
''' Each GetDataTable call without a transaction creates its own SqlConnection from ConStr, so an
''' instance keeps no open connection between calls, and disposing it only clears the DataObj field.
''' </summary>
Public Class ItemMoves_View_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' GetObject declares a local with the same name, which hides this field inside that method.
    ''' Dispose sets this field to Nothing.
    ''' </summary>
    Private DataObj As ItemMoves_Viewinfo = Nothing
    ''' <summary>
    ''' Passed to SqlCommand.CommandTimeout, which counts in seconds. The default is 30.
    ''' </summary>
    Private TimeOut_ As Integer = 30
    Public Property TimeOut() As Integer
        Get
            Return TimeOut_
        End Get
        Set(ByVal value As Integer)
            ' Zero and negative values reset to 30 rather than being stored, so a caller cannot
            ' set 0, which SqlCommand treats as waiting without limit. For example, TimeOut = -5
            ' reads back as 30 and TimeOut = 120 reads back as 120.
            If value <= 0 Then
                TimeOut_ = 30
            Else
                TimeOut_ = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The connection string and database name go to SoftexDAO. GetDataTable later reads ConStr
    ''' whenever it is called without a transaction.
    ''' </summary>
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub
    ''' <summary>
    ''' Returns one table (d0) when not paged. When paged it returns two: d0 holds the page rows and
    ''' d1 holds a single RowsCount cell with the total row count before paging. Cols must not be
    ''' Nothing because the select list loop reads it directly. A failure without DBTrans is logged
    ''' and returns the DataSet as filled so far, possibly with no tables. A failure with DBTrans is
    ''' rethrown as a new Exception carrying only the original's text.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, _
                                  Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, _
                                  Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sb As New System.Text.StringBuilder
        Dim PList As New List(Of SqlParameter)
        ' Paging is on only when a RangeInfo is supplied and its Enable flag is set. A disabled
        ' range behaves as if none were passed, and ResultsCount then applies as a plain top.
        Dim Paged As Boolean = False
        If IsNothing(RowNumber) = False Then
            If RowNumber.Enable = True Then
                Paged = True
            End If
        End If
        With sb
            If Paged Then
                ' In paged mode the whole filtered, grouped select becomes the common table
                ' expression tbl, and the outer selects read from it.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In the unpaged form top goes straight after select. In paged mode it is applied
                ' to the outer select instead, after the row number range.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Every column is written with a trailing comma. In paged mode the Row_number
            ' expression follows that comma. In unpaged mode the last comma is removed after the
            ' loop.
            For Each Col As EnumColumns In Cols
                ' AllColumns maps to an empty name in GetColumnName, so it is matched here by its
                ' enum name and written as *.
                If Col.ToString = "AllColumns" Then
                    .Append("*").Append(",")
                Else
                    .Append(GetColumnName(Col)).Append(",")
                End If
            Next

            If Paged Then
                ' The Row_number order decides which rows fall on which page. The outer query
                ' orders by the resulting RowNumber.
                .Append("Row_number() over ( order by ")
                Dim SortAdded As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", and Substring
                        ' cuts that prefix off so only the column list goes inside over(). For
                        ' example, sorting by Movedate descending and then Serial gives " order by
                        ' [Movedate] desc,[Serial]", which becomes "[Movedate] desc,[Serial]".
                        ' With RandomResults on, ",newid()" follows as a final tiebreak.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        ' An empty sort list, like a missing one, falls through to the serial
                        ' order below. RandomResults is then not used at all in paged mode,
                        ' because GetSortQuery is never called.
                        SortAdded = False
                    End If
                Else
                    SortAdded = False
                End If

                If SortAdded = False Then
                    ' EnumColumns has a Serial member, so this loop finds it and unsorted pages are
                    ' numbered in serial order. The Cols(0) fallback below is reached only when a
                    ' group by leaves serial out.
                    Dim ColNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To ColNames.Length - 1
                        ' Serial is usable only when there is no group by or the group by includes
                        ' it, because a window order over a grouped query can only use grouped
                        ' columns.
                        If ColNames(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortAdded = True
                            Exit For
                        End If
                    Next
                    If SortAdded = False Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The quoted alias becomes the RowNumber column that the outer where and order by
                ' refer to, and it also appears in the returned page rows.
                .Append(") as 'RowNumber'")

            Else
                ' Unpaged, nothing follows the column list, so the trailing comma from the loop is
                ' removed here.
                .Remove(.Length - 1, 1)
            End If

            ' "0 = 0" is always true, so each filter fragment can start with its own " and " or "
            ' or " without treating the first filter differently.
            .Append(" From [ItemMoves_View] where 0 = 0 ")
            ' Getfilters adds its parameters to PList while returning the text that refers to
            ' them. Both must reach the same command.
            .Append(Getfilters(Filters, PList))

            If IsNothing(GroupBy) = False Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each sCol As EnumColumns In GroupBy
                        .Append(GetColumnName(sCol)).Append(",")
                    Next
                    ' Removes the comma left after the last group by column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If Not Paged Then
                ' Unpaged sorting comes after the group by, as SQL requires. An empty sort list
                ' without RandomResults adds nothing.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' The snapshot holds the complete "with tbl as (...)select " text before the top
                ' and range are added. The second statement reuses it, so RowsCount counts every
                ' row in tbl, not just the current page.
                Dim TempStr As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' between includes both ends. FromValue 11 and ToValue 20 return rows 11 to
                    ' 20, ten rows in total, which is the second page at a page size of 10. Both
                    ' bounds go through CInt and are written into the text as integers.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Appending the snapshot after ";" makes a second statement in the same batch, for
                ' example "with tbl as (...)select  count(*) as RowsCount from tbl". Fill turns
                ' that into a second table.
                .Append(";").Append(TempStr).Append(" count(*) as RowsCount from tbl")
                TempStr = Nothing
            End If

        End With
        ' The DataSet is named D, and its tables are renamed d0, d1 after filling.
        Dim Ds As New DataSet("D")
        Dim DbCon As SqlConnection = Nothing
        ' With a transaction, the command must use the transaction's own connection and have
        ' Transaction set, because SqlClient rejects commands on a connection that has a pending
        ' local transaction unless the command is enlisted in it.
        If IsNothing(DBTrans) Then
            DbCon = New SqlConnection(ConStr)
        Else
            DbCon = DBTrans.Connection()
        End If
        Using Cmd As SqlCommand = New SqlCommand(sb.ToString(), DbCon)
            sb = Nothing
            Cmd.CommandTimeout = TimeOut
            ' The parameters are moved onto this command. A SqlParameter can belong to only one
            ' parameter collection, so PList is not reused afterwards.
            If PList.Count > 0 Then
                For Each P As SqlParameter In PList
                    Cmd.Parameters.Add(P)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If IsNothing(DBTrans) = False Then
                Cmd.Transaction = DBTrans
            End If
            Using DA As New SqlDataAdapter(Cmd)
                Try
                    ' Fill opens the connection when it is closed and closes it again afterwards.
                    ' A connection that is already open, as a transaction's connection is, stays
                    ' open.
                    DA.Fill(Ds)
                    'update dataset tables names
                    For J As Integer = 0 To Ds.Tables.Count - 1
                        ' Fill names its tables Table, Table1 and so on. Renaming them gives d0
                        ' for the rows and, when paged, d1 for the count.
                        Ds.Tables(J).TableName = "d" & J
                    Next
                Catch ex As Exception
                    ' Without a transaction the error goes only to the log and the caller gets the
                    ' DataSet as it stands, which may have no tables.
                    LogError(ex, " ::ItemMoves_View.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        ' Rethrowing lets a caller holding a transaction see the failure before it
                        ' commits. Only the text of the original exception survives, not its type
                        ' or inner exception.
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using

        Return Ds
    End Function

    ''' <summary>
    ''' Returns one object per row of table d0. In paged mode that is the current page, and the d1
    ''' count is not read. The empty argument leaves RandomResults False. Any failure, including
    ''' GetDataTable returning a DataSet with no tables, ends in the Catch and returns Nothing
    ''' instead of a list. A query with no matching rows returns an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, _
                                   Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                   Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ItemMoves_Viewinfo)
        Dim ObjList As New List(Of ItemMoves_Viewinfo)
        Try
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim TempData As New ItemMoves_Viewinfo
                ' Only columns named individually in Cols are copied. AllColumns matches no case
                ' here, so a request for * gives objects with default values only. Each case reads
                ' the cell by the name from GetColumnName and leaves the field at its default when
                ' the cell is DBNull.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        ' A cell whose value cannot convert to the field's type throws here. The
                        ' Catch below then discards the whole list, not just that row.
                        Case EnumColumns.OptionalValue1
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.OptionalValue1 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.OptionalValue2
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.OptionalValue2 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.OptionalValue3
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.OptionalValue3 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                ' Serial is a Long field. The rest of the integer fields,
                                ' BaseDocumentSerial included, are Integer.
                                TempData.Serial = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Movedate
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                ' Movedate is stored in an Integer field, not a Date.
                                TempData.Movedate = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Store
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Store = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Itemcode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Qtyin
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Qtyin = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Qtyout
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Qtyout = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Price
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Price = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.C1
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.C1 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.C2
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.C2 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.InventorySideCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.InventorySideCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Document
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Document = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Salestaxes
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Salestaxes = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Movetext = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Addvalue
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Addvalue = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Batchno
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Batchno = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Discount
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Discount = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Discountprecentage
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Discountprecentage = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Remarks = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Qty2in
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Qty2in = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Qty2out
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Qty2out = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Relateditem
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Relateditem = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Packsize
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Packsize = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Packcode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Packcode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Worker
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Worker = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Doctype
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Doctype = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentSideCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentSideCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Scode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentSalesMan
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentSalesMan = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Hasmovement
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Hasmovement = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Pos
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Pos = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                ' Servernow is the only Date field, so a DBNull cell leaves it at
                                ' Date's default value.
                                TempData.Servernow = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Coin
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Coin = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Coinrate = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemName
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemName = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Code
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Code = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemSupplier
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemSupplier = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemMainGroup
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemMainGroup = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemSubGroup
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemSubGroup = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemStatus
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemStatus = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemBasicPackSize
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemBasicPackSize = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemPartno
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemPartno = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemWeight
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemWeight = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemVolume
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemVolume = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.ItemTreeGroup
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.ItemTreeGroup = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Isproduct
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Isproduct = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Israw
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Israw = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Itemgroup3
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Itemgroup3 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Itemgroup4
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Itemgroup4 = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Itemhasbatchno
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Itemhasbatchno = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Itemtype
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Itemtype = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentCC
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentCC = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentActivity
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentActivity = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentInventorySideCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentInventorySideCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentVehicle
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentVehicle = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentShift
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentShift = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentDocClass
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentDocClass = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentDueDate
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                ' DocumentDueDate is also held as an Integer.
                                TempData.DocumentDueDate = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.Rentalcontract
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.Rentalcontract = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.RentalContractCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.RentalContractCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.RentalContractSideType
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.RentalContractSideType = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.RentalContractSideCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.RentalContractSideCode = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.DocumentRemarks
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.DocumentRemarks = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.BaseDocumentSerial
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.BaseDocumentSerial = dr(GetColumnName(Col))
                            End If
                        Case EnumColumns.BaseDocumentCode
                            If Not IsDBNull(dr(GetColumnName(Col))) Then
                                TempData.BaseDocumentCode = dr(GetColumnName(Col))
                            End If
                    End Select
                Next
                ' The object is added even when every requested cell was DBNull, so the list count
                ' always equals the row count.
                ObjList.Add(TempData)
            Next
        Catch ex As Exception
            LogError(ex, " :: ItemMoves_View.GetListDataObj")
            ' Nothing, rather than a partly filled list, signals failure to the caller.
            ObjList = Nothing
        End Try

        Return ObjList
    End Function
    ''' <summary>
    ''' Makes an ItemMoves_Viewinfo from arguments without touching the database. Each field is
    ''' assigned from the argument of the same name, in field declaration order.
    ''' </summary>
    Public Function GetObject(ByVal OptionalValue1 As String, ByVal OptionalValue2 As String, ByVal OptionalValue3 As String, ByVal Serial As Long, ByVal Movedate As Integer, ByVal Store As Integer, ByVal Itemcode As Integer, ByVal Qtyin As Decimal, ByVal Qtyout As Decimal, ByVal Price As Decimal, ByVal C1 As Integer, ByVal C2 As Integer, ByVal InventorySideCode As Integer, ByVal Document As Integer, ByVal Salestaxes As Decimal, ByVal Movetext As String, ByVal Addvalue As Decimal, ByVal Batchno As String, ByVal Discount As Decimal, ByVal Discountprecentage As Decimal, ByVal Remarks As String, ByVal Qty2in As Decimal, ByVal Qty2out As Decimal, ByVal Relateditem As Integer, ByVal Packsize As Decimal, ByVal Packcode As Integer, ByVal Worker As Integer, ByVal DocumentCode As Integer, ByVal Doctype As Integer, ByVal DocumentSideCode As Integer, ByVal Scode As Integer, ByVal DocumentSalesMan As Integer, ByVal Hasmovement As Integer, ByVal Pos As Integer, ByVal Servernow As Date, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal ItemName As String, ByVal Code As String, ByVal ItemSupplier As Integer, ByVal ItemMainGroup As Integer, ByVal ItemSubGroup As Integer, ByVal ItemStatus As Integer, ByVal ItemBasicPackSize As Integer, ByVal ItemPartno As String, ByVal ItemWeight As Decimal, ByVal ItemVolume As Decimal, ByVal ItemTreeGroup As Integer, ByVal Isproduct As Integer, ByVal Israw As Integer, ByVal Itemgroup3 As Integer, ByVal Itemgroup4 As Integer, ByVal Itemhasbatchno As Integer, ByVal Itemtype As Integer, ByVal DocumentCC As Integer, ByVal DocumentActivity As Integer, ByVal DocumentInventorySideCode As Integer, ByVal DocumentVehicle As Integer, ByVal DocumentShift As Integer, ByVal DocumentDocClass As Integer, ByVal DocumentDueDate As Integer, ByVal Rentalcontract As Integer, ByVal RentalContractCode As Integer, ByVal RentalContractSideType As Integer, ByVal RentalContractSideCode As Integer, ByVal DocumentRemarks As String, ByVal BaseDocumentSerial As Integer, ByVal BaseDocumentCode As Integer) As ItemMoves_Viewinfo
        ' This local hides the class field of the same name, so the returned object is new on each
        ' call and the field is left unchanged.
        Dim DataObj As New ItemMoves_Viewinfo
        With DataObj
            .OptionalValue1 = OptionalValue1
            .OptionalValue2 = OptionalValue2
            .OptionalValue3 = OptionalValue3
            .Serial = Serial
            .Movedate = Movedate
            .Store = Store
            .Itemcode = Itemcode
            .Qtyin = Qtyin
            .Qtyout = Qtyout
            .Price = Price
            .C1 = C1
            .C2 = C2
            .InventorySideCode = InventorySideCode
            .Document = Document
            .Salestaxes = Salestaxes
            .Movetext = Movetext
            .Addvalue = Addvalue
            .Batchno = Batchno
            .Discount = Discount
            .Discountprecentage = Discountprecentage
            .Remarks = Remarks
            .Qty2in = Qty2in
            .Qty2out = Qty2out
            .Relateditem = Relateditem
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
            .Rentalcontract = Rentalcontract
            .RentalContractCode = RentalContractCode
            .RentalContractSideType = RentalContractSideType
            .RentalContractSideCode = RentalContractSideCode
            .DocumentRemarks = DocumentRemarks
            .BaseDocumentSerial = BaseDocumentSerial
            .BaseDocumentCode = BaseDocumentCode
        End With
        Return DataObj
    End Function

#Region "Helper functions"

    ''' <summary>
    ''' Column names equal the enum member names. A member added to EnumColumns without a case here
    ''' still maps through Case Else to its own name. The two marker members map to an empty string,
    ''' which is why GetDataTable writes * for AllColumns itself.
    ''' </summary>
    Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.OptionalValue1
                Return "OptionalValue1"
            Case EnumColumns.OptionalValue2
                Return "OptionalValue2"
            Case EnumColumns.OptionalValue3
                Return "OptionalValue3"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Qtyin
                Return "Qtyin"
            Case EnumColumns.Qtyout
                Return "Qtyout"
            Case EnumColumns.Price
                Return "Price"
            Case EnumColumns.C1
                Return "C1"
            Case EnumColumns.C2
                Return "C2"
            Case EnumColumns.InventorySideCode
                Return "InventorySideCode"
            Case EnumColumns.Document
                Return "Document"
            Case EnumColumns.Salestaxes
                Return "Salestaxes"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Addvalue
                Return "Addvalue"
            Case EnumColumns.Batchno
                Return "Batchno"
            Case EnumColumns.Discount
                Return "Discount"
            Case EnumColumns.Discountprecentage
                Return "Discountprecentage"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Qty2in
                Return "Qty2in"
            Case EnumColumns.Qty2out
                Return "Qty2out"
            Case EnumColumns.Relateditem
                Return "Relateditem"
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
            Case EnumColumns.Rentalcontract
                Return "Rentalcontract"
            Case EnumColumns.RentalContractCode
                Return "RentalContractCode"
            Case EnumColumns.RentalContractSideType
                Return "RentalContractSideType"
            Case EnumColumns.RentalContractSideCode
                Return "RentalContractSideCode"
            Case EnumColumns.DocumentRemarks
                Return "DocumentRemarks"
            Case EnumColumns.BaseDocumentSerial
                Return "BaseDocumentSerial"
            Case EnumColumns.BaseDocumentCode
                Return "BaseDocumentCode"
            ' NoColumnName lets a Criteria write only a connector, brackets, operator or value.
            ' Getfilters checks for it and writes no column text.
            Case EnumColumns.NoColumnName
                Return ""
            Case EnumColumns.AllColumns
                Return ""
            Case Else
                ' For a number that matches no member, Enum.ToString returns the number itself.
                ' For example, CType(99, EnumColumns) gives "99".
                Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' Returns text such as " order by [Movedate] desc,[Serial]", or an empty string when there are
    ''' no sort columns and RandomResults is off. GetDataTable's paged branch cuts off exactly the "
    ''' order by " prefix, so the leading text must keep that form.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        With sb
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each SCol As SortColumn In SortCols
                        ' Square brackets are placed around each name. Ascending is written as no
                        ' keyword at all, so SQL's default order applies.
                        .Append("[").Append(GetColumnName(SCol.Column)).Append("]").Append(IIf(SCol.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Removes the comma after the last sort column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' A non-empty builder means an order by already exists, so newid() is added as one
                ' more key. Otherwise newid() becomes the only key.
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Returns the text that follows "where 0 = 0", with one fragment for each printed criterion.
    ''' Each fragment is written in this order: connector, optional open bracket, optional function
    ''' wrapper, column, operator text, value, and optional close bracket. For example, a Store
    ''' criterion of type Int with value 5 and And_ gives " and Store" followed by the operator text
    ''' and "5". A Nothing filter list returns an empty string. Parameter values are added to PList
    ''' under the names the text refers to.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As New System.Text.StringBuilder
        If IsNothing(Filters) = False Then
            Dim ParamsList As New List(Of String)
            Dim SPName As String = ""
            With sb
                ' A RangeValues criterion whose RangeInfo is disabled is skipped entirely,
                ' including its connector and any bracket it carries.
                Dim PrintIt As Boolean = True
                For Each C As Criteria In Filters
                    PrintIt = True
                    If C.DataType = EnumDataType.RangeValues Then
                        If IsNothing(C.KeyValue) = False Then
                            PrintIt = CType(C.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If PrintIt Then
                        Select Case C.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, so the fragment joins directly onto
                            ' whatever text comes before it.
                            Case EnumCondition_And_Or.Empty_
                                '' Do nothing . 
                        End Select
                        Select Case C.Position
                            Case EnumConditionPosition.OpenBracket
                                ' The open bracket is written after the connector, giving text
                                ' such as " and (Store...". A later criterion with CloseBracket
                                ' closes it.
                                .Append("(")
                        End Select
                        If C.Operation = EnumOperation.Contains Then
                            ' For Contains, the operator text is written first as a function name,
                            ' and the column and value become its two arguments: name(column,
                            ' @param).
                            .Append(GetOperation(C.Operation)).Append("(")
                        End If
                        If (C.ColName <> EnumColumns.NoColumnName) Then
                            .Append(GetColumnName(C.ColName))
                        End If
                        Select Case C.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            ' NO_Operation writes no operator, and Contains already wrote its text
                            ' above. Every other operation writes its text between the column and
                            ' the value.
                            Case Else
                                .Append(GetOperation(C.Operation))
                        End Select
                        Select Case C.DataType
                            Case EnumDataType.Txt
                                ' The Txt parameter is named after the column. A second text
                                ' filter on the same column gets a 1 added to the name.
                                SPName = GetSqlParameterName(ParamsList, GetColumnName(C.ColName))
                                Select Case C.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlParameter("@" & SPName, GetSearchQuery(C.KeyValue.ToString, C.ContainsType)))
                                    Case Else
                                        ' Text compared with any operation other than Contains is
                                        ' wrapped in % on both sides. For example, "abc" is sent
                                        ' as "%abc%".
                                        PList.Add(New SqlParameter("@" & SPName, "%" & C.KeyValue.ToString & "%"))
                                End Select
                                .Append("@").Append(SPName)
                            Case EnumDataType.ListOfInteger
                                ' The list goes into the statement text through
                                ' GetSerialsStrFromList, without a SqlParameter.
                                .Append(GetSerialsStrFromList(C.KeyValue))
                            Case EnumDataType.Int
                                ' An Int value goes into the text as a literal through CInt.
                                ' DBNull is written as the keyword null. For example, a KeyValue
                                ' of 7 becomes "7", and a value of 2.5 rounds to 2 under CInt's
                                ' rounding to even.
                                If IsDBNull(C.KeyValue) Then
                                    .Append("null")
                                Else
                                    .Append(CInt(C.KeyValue))
                                End If
                            Case EnumDataType.RangeValues
                                If PrintIt Then
                                    With CType(C.KeyValue, RangeInfo)
                                        ' Two parameters named From<column> and To<column> are
                                        ' joined by " And ". For example, a Movedate range gives
                                        ' "@FromMovedate And @ToMovedate", and a second Movedate
                                        ' range in the same call gives "@FromMovedate1 And
                                        ' @ToMovedate1".
                                        sb.Append(AddFilterParameter(ParamsList, PList, "From" & GetColumnName(C.ColName), CObj(.FromValue))) _
                                          .Append(" And ") _
                                          .Append(AddFilterParameter(ParamsList, PList, "To" & GetColumnName(C.ColName), CObj(.ToValue)))
                                    End With
                                End If
                            ' No_DATA writes no value, for criteria where the operator text is
                            ' complete on its own.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type is sent as a parameter named Val<column>.
                                ' AddFilterParameter turns a Nothing value into SQL NULL.
                                .Append(AddFilterParameter(ParamsList, PList, "Val" & GetColumnName(C.ColName), C.KeyValue))
                        End Select
                        If C.Operation = EnumOperation.Contains Then
                            .Append(")")
                        End If
                        Select Case C.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
            ' The name list exists only for this call, so names are unique within one statement.
            ' That matches PList, which also belongs to a single GetDataTable call.
            ParamsList = Nothing
        End If
        Return sb.ToString
    End Function
    Private Function AddFilterParameter(ByVal ParamsList As List(Of String), ByRef PList As List(Of SqlParameter), ByVal BaseName As String, ByVal Value As Object) As String
        Dim Name As String = GetSqlParameterName(ParamsList, BaseName)
        Dim ParamValue As Object = Value
        If IsNothing(ParamValue) Then
            ' SqlClient treats a parameter whose Value is Nothing as not supplied, whereas
            ' DBNull.Value sends SQL NULL.
            ParamValue = DBNull.Value
        End If
        PList.Add(New SqlParameter("@" & Name, ParamValue))
        Return "@" & Name
    End Function
    ''' <summary>
    ''' Resolves a name clash by adding "1" and checking again, recursively. With Store and Store1
    ''' already taken, Store first tries Store1, then settles on Store11. Only the final name is
    ''' added to the list.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim TempStr As String = ColName
        If ParamsNames.Contains(ColName) Then
            TempStr = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return TempStr
    End Function
    ''' <summary>
    ''' Turns free text into search text for a Contains filter. Outside quotes, words are joined by
    ''' " And " or " Or " according to ContainsType. Inside a quoted phrase, words are joined by "
    ''' near ". For example, red "big car" blue with And_ becomes red And "big near car" And blue.
    ''' Any ContainsType other than And_ or OR_ adds no joiner, so red blue becomes redblue.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New StringBuilder
        ' The input splits on spaces, dropping the empty word two spaces in a row would give. An
        ' empty input returns an empty string.
        Dim Subs As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Integer = 0
        Dim CloseQuotes As Boolean = False
        With sb
            For I = 0 To Subs.Length - 1
                If I <> 0 Then
                    If CloseQuotes Then
                        ' A lone quote token is attached to its neighbour with no space and no
                        ' near. For example, " big " splits into three tokens and comes out as
                        ' "big".
                        If Subs(I - 1) <> """" And Subs(I) <> """" Then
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

                ' The phrase state flips once per token with an odd number of quotes. A single
                ' token such as "word" therefore opens no phrase.
                If (Subs(I).Length - Subs(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If CloseQuotes Then
                        CloseQuotes = False
                    Else
                        CloseQuotes = True
                    End If
                End If
                ' Tokens are written unchanged, so their quotes pass straight into the search
                ' text.
                sb.Append(Subs(I))
            Next
        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes listed words, single digits and single letters that stand as whole words, ignoring
    ''' case. Each match is replaced by a space so neighbouring words do not merge. The whitespace
    ''' is then collapsed and trimmed. For example, "the red car" becomes "red car", and "item 5"
    ''' becomes "item". The word boundaries leave "12" as it is, because 1 is followed by another
    ''' word character.
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Dim Noise As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|" _
         & "$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|" _
         & "for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|" _
         & "make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|" _
         & "re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|" _
         & "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|" _
         & "while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' Remove common noise words.
        Dim result As String = System.Text.RegularExpressions.Regex.Replace( _
         s, Noise, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' Remove extra whitespace gaps.
        result = System.Text.RegularExpressions.Regex.Replace(result, "\s+", " ")

        Return result.Trim()
    End Function
#End Region

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first Dispose call, so later calls skip the cleanup.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing flag is not checked. The only cleanup is clearing DataObj.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

#Region "Object's Members"
    ''' <summary>
    ''' Field bag filled by GetListDataObj and GetObject. Strings start as "" and numbers as 0, so
    ''' after GetListDataObj a DBNull cell cannot be told apart from a real empty string or a real
    ''' zero.
    ''' </summary>
    Public Class ItemMoves_Viewinfo
        Public OptionalValue1 As String = ""
        Public OptionalValue2 As String = ""
        Public OptionalValue3 As String = ""
        Public Serial As Long
        Public Movedate As Integer
        Public Store As Integer
        Public Itemcode As Integer
        Public Qtyin As Decimal
        Public Qtyout As Decimal
        Public Price As Decimal
        Public C1 As Integer
        Public C2 As Integer
        Public InventorySideCode As Integer
        Public Document As Integer
        Public Salestaxes As Decimal
        Public Movetext As String = ""
        Public Addvalue As Decimal
        Public Batchno As String = ""
        Public Discount As Decimal
        Public Discountprecentage As Decimal
        Public Remarks As String = ""
        Public Qty2in As Decimal
        Public Qty2out As Decimal
        Public Relateditem As Integer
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
        Public Servernow As Date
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
        Public Rentalcontract As Integer
        Public RentalContractCode As Integer
        Public RentalContractSideType As Integer
        Public RentalContractSideCode As Integer
        Public DocumentRemarks As String = ""
        Public BaseDocumentSerial As Integer
        Public BaseDocumentCode As Integer
    End Class
    ''' <summary>
    ''' Two members with implicit values: Error_ is 0 and Success is 1.
    ''' </summary>
    Public Enum EnumDeleteItemMoves_View
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Values are implicit and start at 0, so inserting a member renumbers every member after it.
    ''' AllColumns is 0, which means a Criteria or SortColumn whose column is never set points at
    ''' AllColumns. A new column needs a case in GetListDataObj and a field in ItemMoves_Viewinfo to
    ''' be copied into objects. GetColumnName maps it through Case Else even without its own case.
    ''' </summary>
    Public Enum EnumColumns
        ''' <summary>
        ''' AllColumns is a marker for * rather than a column. GetColumnName maps it to an empty
        ''' string.
        ''' </summary>
        AllColumns
        OptionalValue1
        OptionalValue2
        OptionalValue3
        Serial
        Movedate
        Store
        Itemcode
        Qtyin
        Qtyout
        Price
        C1
        C2
        InventorySideCode
        Document
        Salestaxes
        Movetext
        Addvalue
        Batchno
        Discount
        Discountprecentage
        Remarks
        Qty2in
        Qty2out
        Relateditem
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
        Rentalcontract
        RentalContractCode
        RentalContractSideType
        RentalContractSideCode
        DocumentRemarks
        BaseDocumentSerial
        BaseDocumentCode
        ''' <summary>
        ''' NoColumnName is a marker for criteria that carry no column. GetColumnName also maps it
        ''' to an empty string.
        ''' </summary>
        NoColumnName
    End Enum
    ''' <summary>
    ''' One filter step for Getfilters. ConditionType is the connector written before the step,
    ''' Position adds an open or close bracket, and ContainsType picks the word joiner used by
    ''' GetSearchQuery.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As SoftexDAO.EnumDataType
        ''' <summary>
        ''' KeyValue starts as a plain Object, not Nothing. Its expected type follows DataType: a
        ''' RangeInfo for RangeValues, a value CInt accepts (or DBNull) for Int, and anything with a
        ''' useful ToString for Txt.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation
        Public ConditionType As SoftexDAO.EnumCondition_And_Or
        Public Position As SoftexDAO.EnumConditionPosition
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        ''' <summary>
        ''' Leaves ColName at AllColumns, which has an empty name, and leaves every enum field at
        ''' its zero value.
        ''' </summary>
        Public Sub New()

        End Sub
        ''' <summary>
        ''' Unless overridden, the criterion joins with And_, uses no brackets, and a Contains
        ''' search joins its words with And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, Optional ByVal CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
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
    ''' One order by key for GetSortQuery. The column name is written in brackets, followed by "
    ''' desc" when IsDesc is set.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        ''' <summary>
        ''' False means ascending, which GetSortQuery writes as no keyword.
        ''' </summary>
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region
End Class
