' Keeps a moving weighted average purchase price for standard items in each store, using the
' movement rows in itemmoves and ViewItemMovesAvgBPriceEvaluation. The count checks find movement
' rows that change quantity but still have a null avgbprice. The movement report lists one item's
' movements in one store in processing order, numbers them, and can prepend an opening balance
' row. The recalculation walks that list, carries running quantity and value, and writes back each
' avgbprice that changed. The document-level path and the background thread repeat this over every
' active store until a full pass changes nothing. Every method opens its own connection from the
' shared connection string.
Imports System.IO
Imports SoftexEngine
Imports TelerikData

''' <summary>
''' Just For Standard Items - Exculdes Fetures-Assmebly CONCRET SERVICE
''' </summary>
Public Class ZallevexInventoryAccounting_CalculationClass
    ''' <summary>
    ''' Each method builds a new SqlConnection from this string, so no connection stays open between
    ''' calls.
    ''' </summary>
    Private ConStr As String
    Private DBName As String
    Private ActiveLanguage As SoftexEngine.Languages
    ''' <summary>
    ''' The constructor replaces the default of 30. Only the adapter queries in the balance and
    ''' report methods set CommandTimeout from it; the other commands keep their default timeout.
    ''' </summary>
    Private LongQueriesTimeOut As Integer = 30

    ''' <summary>
    ''' A stock quantity and its total value for one item in one store.
    ''' GetItemEvalValue_AvgPriceOnDate_OnStore fills it, and the report turns it into an opening
    ''' row.
    ''' </summary>
    Public Class Obj_ItemStartBalanceQty_WithValue
        Public Qty As Decimal = 0
        Public TotalValue As Decimal = 0

        Public ReadOnly Property UnitPrice As Decimal
            Get
                ' A zero quantity returns 0, which avoids a division by zero.
                If Qty = 0 Then Return 0
                ' The price is rounded to four places by going through text. For example,
                ' TotalValue 100 and Qty 3 give "33.3333", which converts back to 33.3333D.
                Return CType((TotalValue / Qty).ToString("0.0000"), Decimal)
            End Get
        End Property
    End Class

    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String, ByVal ActiveLanguage_ As SoftexEngine.Languages, ByVal TimeOut_ As Integer)
        ConStr = ConStr_
        DBName = DBName_
        ActiveLanguage = ActiveLanguage_
        LongQueriesTimeOut = TimeOut_
    End Sub

#Region "Calculations Codes"
    ''' <summary>
    ''' Sums the net quantity and net value of one item in one store over all moves dated on or
    ''' before OnDatex_. On any exception it logs the error and returns Nothing instead of throwing.
    ''' </summary>
    Public Function GetItemEvalValue_AvgPriceOnDate_OnStore(ByVal ItemCode_ As Integer, ByVal Store_ As Integer, ByVal OnDatex_ As Integer) As Obj_ItemStartBalanceQty_WithValue
        Dim StartBalance As New Obj_ItemStartBalanceQty_WithValue
        Using CN As New SqlClient.SqlConnection(ConStr)
            Try
                ' The isnull wrappers turn a set with no matching rows into zero totals instead of
                ' NULLs.
                Using DA As New SqlClient.SqlDataAdapter("select isnull(sum(qtyin-qtyout),0) as TotalQTY,isnull(Sum(valuein-valueout),0) as TotalValue from ViewItemMovesAvgBPriceEvaluation where itemcode=@itemcode and store=@store and movedate<=@ondatex", CN)
                    With DA.SelectCommand
                        .CommandTimeout = LongQueriesTimeOut
                        With .Parameters
                            .AddWithValue("@itemcode", ItemCode_)
                            .AddWithValue("@store", Store_)
                            .AddWithValue("@ondatex", OnDatex_)
                        End With
                    End With
                    Using DT As New DataTable("d")
                        With DT
                            DA.Fill(DT)
                            If DT.Rows.Count = 0 Then
                                StartBalance.TotalValue = 0
                                StartBalance.Qty = 0
                            ElseIf DT.Rows(0)("totalqty") = 0 Then
                                StartBalance.TotalValue = 0
                                StartBalance.Qty = 0
                            Else
                                ' DataRow column lookup ignores case, so "totalqty" above and
                                ' "TotalQTY" here name the same column.
                                StartBalance.Qty = CType(DT.Rows(0)("TotalQTY"), Decimal)
                                StartBalance.TotalValue = CType(DT.Rows(0)("TotalValue"), Decimal)
                            End If
                        End With
                    End Using
                End Using
                Return StartBalance
            Catch ex As Exception
                LogError(ex.ToString & " :: @GetItemEvalValue_AvgPriceOnDate_OnStore")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' True when at least one move on or before OnDatex_ changes quantity (qtyin differs from
    ''' qtyout) and has no avgbprice yet. SQL errors are not caught here; they reach the caller.
    ''' </summary>
    Public Function IsItemNeedsUpdateOnspecificStore_NoExHandling(ByVal ItemCode_ As Integer, ByVal StoreID_ As Integer, ByVal OnDatex_ As Integer) As Boolean
        Using CN As New SqlClient.SqlConnection(ConStr)
            Using cmdcount As New SqlClient.SqlCommand("select count(*) from itemmoves where itemcode=@itemcode and Store=@store and movedate<=@ondatex and qtyin<>qtyout and avgbprice is null", CN)
                With cmdcount.Parameters
                    .AddWithValue("@itemcode", ItemCode_)
                    .AddWithValue("@store", StoreID_)
                    .AddWithValue("@ondatex", OnDatex_)
                End With
                CN.Open()
                ' ExecuteScalar returns an Object, and it is compared to 0 through late-bound
                ' conversion. COUNT(*) always yields a number, even when no rows match.
                If cmdcount.ExecuteScalar = 0 Then
                    IsItemNeedsUpdateOnspecificStore_NoExHandling = False
                Else
                    IsItemNeedsUpdateOnspecificStore_NoExHandling = True
                End If
                CN.Close()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Runs the same unpriced-move test for a whole store, but counts only items of the standard
    ''' type that have active status.
    ''' </summary>
    Public Function IsStoreContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling(ByVal StoreID_ As Integer, ByVal OnDatex_ As Integer) As Boolean
        Using CN As New SqlClient.SqlConnection(ConStr)
            Using cmdcount As New SqlClient.SqlCommand("select count(*) from itemmoves im inner join items i on i.serial=im.itemcode where i.itemtype=@itemtype and i.status=@itemstatus and im.Store=@store and im.movedate<=@ondatex and im.qtyin<>im.qtyout and im.avgbprice is null", CN)
                With cmdcount.Parameters
                    .AddWithValue("@itemstatus", SystemEnums.EnumStatus.Active)
                    .AddWithValue("@itemtype", SystemEnums.ItemType.StandardItem)
                    .AddWithValue("@store", StoreID_)
                    .AddWithValue("@ondatex", OnDatex_)
                End With
                CN.Open()
                If cmdcount.ExecuteScalar = 0 Then
                    IsStoreContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling = False
                Else
                    IsStoreContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling = True
                End If
                CN.Close()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Collects every item and every store that appear in the document, then counts unpriced moves
    ''' of any of those items in any of those stores, with no date limit. The two lists are matched
    ''' independently, so item A from store 1 and item B from store 2 also check A in store 2.
    ''' </summary>
    Public Function IsDocumentContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling(ByVal Document_ As Integer) As Boolean
        Using CN As New SqlClient.SqlConnection(ConStr)
            Using cmdcount As New SqlClient.SqlCommand("select count(*) from itemmoves im inner join items i on i.serial=im.itemcode where i.itemtype=@itemtype and i.status=@itemstatus and im.itemcode in (Select itemmoves.itemcode from itemmoves where document=@document) and im.store in (Select itemmoves.store from itemmoves where document=@document) and im.qtyin<>im.qtyout and im.avgbprice is null", CN)
                With cmdcount.Parameters
                    .AddWithValue("@itemstatus", SystemEnums.EnumStatus.Active)
                    .AddWithValue("@itemtype", SystemEnums.ItemType.StandardItem)
                    .AddWithValue("@document", Document_)
                End With
                CN.Open()
                If cmdcount.ExecuteScalar = 0 Then
                    IsDocumentContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling = False
                Else
                    IsDocumentContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling = True
                End If
                CN.Close()
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Returns the distinct item codes of standard items moved in the store. When the flag is
    ''' False, only items with unpriced moves are returned. Item status is not filtered here. On
    ''' error it returns Nothing.
    ''' </summary>
    Public Function GetItemsInNeedForUpdateWithinSpecificStore(ByVal StoreID_ As Integer, ByVal ShowAllItems_WithoutNeedUpdateStatus As Boolean) As DataTable
        Using CN As New SqlClient.SqlConnection(ConStr)
            ' Only the type and the store are parameters. The optional clause is a fixed literal
            ' chosen by the flag.
            Using CMD As New SqlClient.SqlCommand("select distinct itemcode from itemmoves im inner join items i on i.serial=im.itemcode where i.itemtype=@itemtype and im.Store=@store" & IIf(ShowAllItems_WithoutNeedUpdateStatus, "", " and im.qtyin<>im.qtyout and im.avgbprice is null"), CN)
                With CMD.Parameters
                    .AddWithValue("@itemtype", SystemEnums.ItemType.StandardItem)
                    .AddWithValue("@store", StoreID_)
                End With
                Try
                    Dim DT As New DataTable("d")
                    Using da As New SqlClient.SqlDataAdapter(CMD)
                        da.Fill(DT)
                    End Using
                    Return DT
                Catch ex As Exception
                    LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.GetItemsInNeedForUpdateWithinSpecificStore")
                    Return Nothing
                End Try
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Builds the ordered movement list of one item in one store that the recalculation consumes.
    ''' Integer.MinValue and Integer.MaxValue mean "no lower bound" and "no upper bound".
    ''' </summary>
    Public Function GetInventoryReport_SpecificItem_OverSpecificStore_DataTable(ByVal ItemCode_ As Integer, ByVal FromDatex_ As Integer, ByVal ToDatex_ As Integer, ByVal StoreID_ As Integer) As DataTable
        Using CN As New SqlClient.SqlConnection(ConStr)
            Try
                ' When there is a lower bound, earlier moves feed the opening balance, so any
                ' unpriced move before FromDatex_ makes it refuse. That SoftexException is logged
                ' and rethrown, while other errors return Nothing.
                If FromDatex_ <> Integer.MinValue Then
                    If IsItemNeedsUpdateOnspecificStore_NoExHandling(ItemCode_, StoreID_, FromDatex_ - 1) Then
                        Throw New SoftexException("Item: " & ItemCode_ & " Needs to be Reclaulcated")
                    End If
                End If
                Dim Strdates As String = ""
                ' The date filter applies when either bound is given. A missing bound keeps its
                ' extreme value.
                If FromDatex_ <> Integer.MinValue OrElse ToDatex_ <> Integer.MaxValue Then
                    ' A missing bound is still passed as its sentinel. For example, no lower bound
                    ' and ToDatex_ 500 give "between -2147483648 and 500".
                    Strdates = " and movedate between @fromdatex and @todatex"
                End If
                ' For doctype 6 rows, this reads the avgbprice (0 when null) of the first returned
                ' row of the same document and item with qtyin = 0. Every other doctype gets 0.
                ' The recalculation uses this value as the cost of an incoming Inner_Transfer.
                Dim StrTransferOutAvgBPriceCriteria As String = ",case doctype when 6 then (select top 1 isnull(avgbprice,0) from itemmoves im where im.document=ViewItemMovesAvgBPriceEvaluation.document and im.itemcode=ViewItemMovesAvgBPriceEvaluation.itemcode and im.qtyin=0) else 0 end as TransferOutAvgBPrice"
                ' The sort order is movedate, then dbo.GetDocumentMoveOrder per doctype and row,
                ' then qtyout ascending, then document. The running average depends on exactly
                ' this sequence.
                Using DA As New SqlClient.SqlDataAdapter("select itemcode,store,imserial,document,movedate,movetext,price,avgbprice,qtyin,qtyout,doctype,code as VoucherCode" & StrTransferOutAvgBPriceCriteria & " from ViewItemMovesAvgBPriceEvaluation where itemcode=@itemcode and store=@store" & Strdates & " order by movedate, dbo.GetDocumentMoveOrder(doctype,IMserial),qtyout,Document", CN)
                    Using DT As New DataTable("D")
                        With DA.SelectCommand
                            .CommandTimeout = LongQueriesTimeOut
                            With .Parameters
                                .AddWithValue("@itemcode", ItemCode_)
                                .AddWithValue("@store", StoreID_)
                                If (Strdates.Trim.Length > 0) Then
                                    .AddWithValue("@fromdatex", FromDatex_)
                                    .AddWithValue("@todatex", ToDatex_)
                                End If
                            End With
                        End With
                        DA.Fill(DT)
                        With DT.Columns
                            ' transnumber records the fetched order as 1..n, so sorting by it
                            ' later rebuilds the SQL order. The opening row gets 0 so that it
                            ' sorts first.
                            .Add("transnumber", GetType(Integer))
                        End With
                        Dim TransNumbers As Integer = 0
                        For Each R As DataRow In DT.Rows
                            TransNumbers += 1
                            R.Item("transnumber") = TransNumbers
                        Next
                        Dim Dr As DataRow
                        If FromDatex_ <> Integer.MinValue Then
                            ' The balance is taken through the day before the range, the same date
                            ' the precondition check used. For example, FromDatex_ 100 gives the
                            ' balance through movedate 99 and a row dated 99.
                            Dim StartBalance As Obj_ItemStartBalanceQty_WithValue = GetItemEvalValue_AvgPriceOnDate_OnStore(ItemCode_, StoreID_, FromDatex_ - 1)
                            ' A zero opening quantity adds no row, so the list starts directly
                            ' with the first move in range.
                            If StartBalance.Qty <> 0 Then
                                Dr = DT.NewRow
                                Dr("transnumber") = 0
                                Dr("itemcode") = ItemCode_
                                Dr("store") = StoreID_
                                Dr("imserial") = 0
                                Dr("document") = 0
                                Dr("movedate") = FromDatex_ - 1
                                Dr("movetext") = MC_SharedTranslation.MC_Translation.AccountingTerms.StartingBalance
                                ' The opening row acts as one incoming move at the balance unit
                                ' price. For example, Qty 4 and value 10 give price and avgbprice
                                ' 2.5000.
                                Dr("price") = StartBalance.UnitPrice
                                Dr("qtyin") = StartBalance.Qty
                                Dr("qtyout") = 0
                                Dr("avgbprice") = StartBalance.UnitPrice
                                DT.Rows.InsertAt(Dr, 0)
                            End If
                        End If
                        ' AcceptChanges marks every row, including the inserted opening row, as
                        ' Unchanged before the table is returned.
                        DT.AcceptChanges()
                        Return DT
                    End Using
                End Using
            Catch ex As SoftexException
                LogError(ex.ErrorMessage & " :: @ZallevexInventoryAccounting_CalculationClass.GetInventoryReport_SpecificItem_OverSpecificStore_DataTable")
                Throw ex
            Catch ex2 As Exception
                LogError(ex2.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.GetInventoryReport_SpecificItem_OverSpecificStore_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Totals of quantity and value per store and item over a date range. A StoreID_ or ItemCode_
    ''' of 0 or less drops that filter. On error it logs and returns Nothing.
    ''' </summary>
    Public Function GetInventoryTransactions_SummaryReport(ByVal FromDatex_ As Integer, ByVal ToDatex_ As Integer, ByVal StoreID_ As Integer, ByVal ItemCode_ As Integer) As DataTable
        Using CN As New SqlClient.SqlConnection(ConStr)
            Try
                Dim sb As New Text.StringBuilder("select store,itemcode,isnull(sum(qtyin),0) as qtyin,isnull(sum(qtyout),0) as qtyout,isnull(sum(valuein),0) as valuein,isnull(Sum(valueout),0) as valueout from ViewItemMovesAvgBPriceEvaluation")
                With sb
                    ' Both bounds are always applied and are written into the SQL text as
                    ' integers. For example, 1 and 31 give "where movedate between 1 and 31".
                    .Append(" where movedate between ").Append(FromDatex_).Append(" and ").Append(ToDatex_)
                    If (StoreID_ > 0) Then .Append(" and store=").Append(StoreID_)
                    If (ItemCode_ > 0) Then .Append(" and itemcode=").Append(ItemCode_)
                    .Append(" group by store,itemcode")
                End With
                Dim DT As New DataTable("D")
                Using DA As New SqlClient.SqlDataAdapter(sb.ToString, CN)
                    DA.Fill(DT)
                End Using
                Return DT
            Catch ex As Exception
                LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.GetInventoryTransactions_SummaryReport")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' A log file kept in the application's startup folder, shared by all instances.
    ''' </summary>
    Public Shared ReadOnly Property CalculationsLog_FileName_FullPath As String
        Get
            Return Application.StartupPath & "\Inventory_Recalc.Log"
        End Get
    End Property
    ''' <summary>
    ''' Deletes the log file if it exists. Failures are logged and not thrown.
    ''' </summary>
    Public Shared Sub Clear_InventoryAccountings_CalculationLogFile_OnDesk()
        Try
            If System.IO.File.Exists(ZallevexInventoryAccounting_CalculationClass.CalculationsLog_FileName_FullPath) Then System.IO.File.Delete(ZallevexInventoryAccounting_CalculationClass.CalculationsLog_FileName_FullPath)
        Catch ex As Exception
            LogError(ex.ToString & ":: @ZallevexInventoryAccounting_CalculationsClass.Clear_CalculationLog")
        End Try
    End Sub
    ''' <summary>
    ''' Runs on the caller's connection, which must already be open. Exceptions propagate, so the
    ''' caller counts only the updates that succeed.
    ''' </summary>
    Private Sub UpdateRowItemAvgBPrice_NoExHandling(ByVal IMSerial_ As Integer, ByVal AvgBPrice_ As Decimal, ByVal CN_ As SqlClient.SqlConnection)
        Using Cmd As New SqlClient.SqlCommand("update itemmoves set avgbprice=@avgbprice where serial=@imserial", CN_)
            With Cmd.Parameters
                .AddWithValue("@avgbprice", AvgBPrice_)
                .AddWithValue("@imserial", IMSerial_)
            End With
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Recomputes every avgbprice of one item in one store and returns how many rows were written.
    ''' Warnings are appended to StrRemarks, one per line. The log line is appended first, and an
    ''' error while writing it is not caught here.
    ''' </summary>
    Public Function Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(ByVal Itemcode_ As Integer, ByVal StoreID_ As Integer, ByRef StrRemarks As String, ByVal ForceReCalculation As Boolean) As Integer
        Dim CalculationsLog_FileName_FullPath As String = ZallevexInventoryAccounting_CalculationClass.CalculationsLog_FileName_FullPath
        File.AppendAllText(CalculationsLog_FileName_FullPath, Now.ToString & "    | ItemCode:" & Itemcode_ & "       StoreID:" & StoreID_ & System.Environment.NewLine)
        Dim Rows_Affected As Integer = 0
        ' Integer.MaxValue as the date makes the check look at the item's whole history.
        ' ForceReCalculation skips the check entirely.
        If ForceReCalculation OrElse IsItemNeedsUpdateOnspecificStore_NoExHandling(Itemcode_, StoreID_, Integer.MaxValue) Then
            ' MinValue and MaxValue fetch the full history with no opening row, so the report's
            ' precondition check is skipped. A Nothing result means nothing is updated.
            Dim DT As DataTable = Me.GetInventoryReport_SpecificItem_OverSpecificStore_DataTable(Itemcode_, Integer.MinValue, Integer.MaxValue, StoreID_)
            If DT Is Nothing Then Return 0
            If (DT.Rows.Count > 0) Then
                With DT.Columns
                    .Add("avgPrice_new", GetType(Decimal))
                End With
                Dim Totalqty As Decimal = 0
                Dim AvgBprice As Decimal = 0
                Dim TotalValue As Decimal = 0
                Dim IsFirstTransaction As Boolean = True
                ' The DataView sort ignores case, so "TransNumber" matches the "transnumber"
                ' column and restores the query order.
                DT.DefaultView.Sort = "TransNumber"
                For Each DRV As DataRowView In DT.DefaultView
                    ' An incoming first row seeds the totals at its own price; for example, qtyin
                    ' 10 at price 5 gives Totalqty 10, TotalValue 50 and AvgBprice 5. Any other
                    ' first row adds a remark and gets 0, and its qtyout is not subtracted.
                    If IsFirstTransaction Then
                        IsFirstTransaction = False
                        If DRV("qtyin") > 0 Then
                            Totalqty += DRV("qtyin")
                            TotalValue += (DRV("qtyin") * DRV("price"))
                            AvgBprice = DRV("price")
                            DRV("avgPrice_new") = AvgBprice
                        Else
                            If StrRemarks.Trim.Length > 0 Then StrRemarks &= System.Environment.NewLine
                            StrRemarks &= "Negative Value On Start Balance on: " & SoftexEngine.Softex_Library_Variables_and_Routines.getdate(DRV("movedate"))
                            DRV("avgPrice_new") = AvgBprice
                        End If
                    Else
                        ' Later incoming rows are costed by doctype. A Sales_Return comes back at
                        ' the current average, an Inner_Transfer at the source's
                        ' TransferOutAvgBPrice, and anything else at its own price. The average is
                        ' then recomputed; for example, 10 units worth 50 plus 5 bought at 8 give
                        ' 15 units worth 90 and an average of 6.
                        If DRV("qtyin") <> 0 Then
                            Select Case DRV("doctype")
                                Case SystemEnums.EnumDocTypes.Sales_Return
                                    DRV("avgPrice_new") = AvgBprice
                                    Totalqty += DRV("qtyin")
                                    TotalValue += (DRV("qtyin") * AvgBprice)
                                Case SystemEnums.EnumDocTypes.Inner_Transfer
                                    DRV("avgPrice_new") = DRV("TransferOutAvgBPrice")
                                    Totalqty += DRV("qtyin")
                                    TotalValue += (DRV("qtyin") * DRV("TransferOutAvgBPrice"))
                                Case Else
                                    DRV("avgPrice_new") = DRV("price")
                                    Totalqty += DRV("qtyin")
                                    TotalValue += (DRV("qtyin") * DRV("price"))
                            End Select
                            ' A quantity at or below zero after an incoming row resets only the
                            ' value and the average, and adds a remark. Totalqty keeps its
                            ' negative value, so the next incoming row is added to it.
                            If Totalqty <= 0 Then
                                TotalValue = 0
                                AvgBprice = 0
                                If StrRemarks.Trim.Length > 0 Then StrRemarks &= System.Environment.NewLine
                                StrRemarks &= "-ve Balance of Item: " & Itemcode_ & " On: " & SoftexEngine.Softex_Library_Variables_and_Routines.getdate(DRV("movedate"))
                            Else
                                AvgBprice = (TotalValue / Totalqty)
                            End If
                        End If
                        ' Outgoing rows take the current average, or 0 when it is not positive,
                        ' which leaves the average unchanged. For example, 15 units worth 90 less
                        ' 5 sold give 10 units worth 60. A row with both qtyin and qtyout ends up
                        ' with the outgoing price.
                        If DRV("qtyout") <> 0 Then
                            If AvgBprice > 0 Then
                                DRV("avgPrice_new") = AvgBprice
                            Else
                                DRV("avgPrice_new") = 0
                            End If
                            Totalqty -= DRV("qtyout")
                            TotalValue -= (DRV("qtyout") * AvgBprice)
                        End If
                    End If
                Next
            End If

            Using CN As New SqlClient.SqlConnection(ConStr)
                Try
                    CN.Open()
                    For Each r As DataRow In DT.Rows
                        ' A row is skipped when its stored price equals the new one after
                        ' formatting both to two decimals. For example, 6.004 and 6.001 both give
                        ' "6.00", so that row is not written. A null stored price is always
                        ' written.
                        If Not IsDBNull(r("avgbprice")) AndAlso CType(r("avgbprice"), Decimal).ToString("0.00") = CType(r("avgPrice_new"), Decimal).ToString("0.00") Then Continue For
                        Try
                            UpdateRowItemAvgBPrice_NoExHandling(r("imserial"), r("avgPrice_new"), CN)
                            ' This is counted after the update runs, so a row whose update throws
                            ' is not counted.
                            Rows_Affected += 1
                        Catch ex As Exception
                            LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.Recalculate_and_UpdateItemAvgBPrice_OverStore")
                        End Try
                    Next
                    CN.Close()
                Catch ex As Exception
                    ' This catch mainly covers opening the connection. Rows already written before
                    ' a failure stay written.
                    LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.Recalculate_and_UpdateItemAvgBPrice_OverStore")
                End Try
            End Using
            ' Callers loop on this count. An Inner_Transfer row takes its cost from another row's
            ' avgbprice, so an update in one store can change the result in another.
            Return Rows_Affected
        Else
            Return 0
        End If
    End Function


    ''' <summary>
    ''' For each item row of the document, recalculates that item in every active store of
    ''' StoresCache_. It repeats the whole round until a pass writes nothing. An item that appears
    ''' on several rows is processed once per row.
    ''' </summary>
    Public Sub Recalculate_and_UpdateItemAvgBPrice_OverDocument(ByVal Document_ As Integer, ByVal StoresCache_ As DataTable)
        Using CN As New SqlClient.SqlConnection(ConStr)
            Dim DT As New DataTable("d")
            ' Rows are read in ascending qtyin order, and that order decides which items are
            ' processed first.
            Using DA As New SqlClient.SqlDataAdapter("select movedate,itemcode,store from ViewItemMovesAvgBPriceEvaluation where document=@document order by qtyin", CN)
                With DA.SelectCommand.Parameters
                    .AddWithValue("@document", Document_)
                End With
                DA.Fill(DT)
                Dim Strremark As String
                For Each R As DataRow In DT.Rows
                    Dim Affected_Rows As Integer = 0
                    Do
                        Affected_Rows = 0
                        ' StoresCache_ must have "status" and "Serial" columns. Only stores with
                        ' status 1 are recalculated.
                        For Each Store_Dr As DataRow In StoresCache_.Select("status=1")
                            Strremark = ""
                            ' False means a store is recalculated only when it still has unpriced
                            ' moves for the item.
                            Affected_Rows += Me.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(R("itemcode"), CType(Store_Dr("Serial"), Integer), Strremark, False)
                            ' Each store's warnings go to the error log on their own.
                            If Strremark.Trim.Length > 0 Then LogError(Strremark)
                        Next
                    Loop While (Affected_Rows <> 0)
                Next
            End Using
        End Using
    End Sub


    ''' <summary>
    ''' Carries copies of its inputs so the recalculation can run on a separate thread. StoreCode_
    ''' is ByRef but is only copied.
    ''' </summary>
    Public Class BackGrounProcessor
        Private ConnStr As String
        Private StoreCode As Integer
        Private ItemCode As Integer
        Private DocumentID As Integer
        Private DBName As String
        Private ActiveLanguage As SoftexEngine.Languages
        Private TBLStoresCache As DataTable = Nothing
        Public Sub New(ByVal Constr_ As String, ByVal DBName_ As String, ByRef StoreCode_ As Integer, ByVal ItemCode_ As Integer, ByVal Document_ As Integer, ByVal ActiveLanguage_ As SoftexEngine.Languages, ByVal StoresCache_ As DataTable)
            ConnStr = Constr_
            DBName = DBName_
            ActiveLanguage = ActiveLanguage_
            StoreCode = StoreCode_
            ItemCode = ItemCode_
            DocumentID = Document_
            TBLStoresCache = StoresCache_
        End Sub

        Public Sub ProcessUpdates()
            ' The thread is started and never joined, so ProcessUpdates returns at once. A new
            ' Thread is a foreground thread by default, so the process keeps running until the
            ' thread finishes.
            Dim newthread As New System.Threading.Thread(AddressOf ProcessUpdates_InSeperate_Process)
            newthread.Start()
        End Sub
        Private Sub ProcessUpdates_InSeperate_Process()
            ' The thread builds its own calculation instance instead of sharing one with the
            ' caller.
            Dim Cls As New ZallevexInventoryAccounting_CalculationClass(ConnStr, DBName, ActiveLanguage, SoftexSetupKeys.GetLongQueries_CommandTimeOut(ConnStr))
            ' The document step and the item step each have their own Try, so a failure in one
            ' still lets the other run. Both can run in one call.
            If DocumentID <> 0 Then
                Try
                    If Cls.IsDocumentContainsItems_ThatNeedsUpdateOnspecificStore_NoExHandling(DocumentID) Then
                        Cls.Recalculate_and_UpdateItemAvgBPrice_OverDocument(DocumentID, TBLStoresCache)
                    End If
                Catch ex As Exception
                    LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.BackGrounProcessor.ProcessUpdates_InSeperate_Process")
                End Try
            End If
            ' Forces recalculation of the item in every active store and repeats until a whole
            ' pass writes nothing. The "" literal is passed to the ByRef remarks through a
            ' temporary, so those remarks are discarded.
            If (StoreCode > 0 AndAlso ItemCode > 0) Then
                Try
                    Dim Affected_rows As Integer = 0
                    Do
                        Affected_rows = 0
                        ' If TBLStoresCache is Nothing, this throws; the Catch below logs it and
                        ' the item step ends.
                        For Each Store_DR As DataRow In TBLStoresCache.Select("status=1")
                            Affected_rows += Cls.Recalculate_and_UpdateItemAvgBPrice_OverStore_AndReturnRows_Affected(ItemCode, CType(Store_DR("Serial"), Integer), "", True)
                        Next
                    Loop While (Affected_rows <> 0)
                Catch ex As Exception
                    LogError(ex.ToString & " :: @ZallevexInventoryAccounting_CalculationClass.BackGrounProcessor.ProcessUpdates_InSeperate_Process")
                End Try
            End If
        End Sub
    End Class
#End Region

End Class
