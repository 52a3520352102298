' Builds inventory and cost-center report tables by running SQL against the database from
' GetConStr and reshaping the results into DataTables. The item circulation report takes opening
' balances from GetInventoryReport as of the day before the interval. It then adds grouped item
' moves from the interval, sorting each document type into incoming or outgoing columns, and
' derives totals, closing balance and a turnover ratio. The other methods find items that went
' negative in a store, value item moves at average buying price, and look up one item's average
' buying price. The cost-center profit report builds on GetCostCentersTotalsRep, which reports
' failure through a table named "err" instead of Nothing.
Imports SoftexEngine
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing

Partial Public Class ReportsDB


    ''' <summary>
    ''' Returns one row per item, or per item and c1/c2 pair when ShowC1C2Cols_ is True, with
    ''' opening balance, inflows, outflows and closing balance for the date interval. A Store_ of 0
    ''' takes every store. On any error it logs and returns Nothing, so callers must test for that.
    ''' </summary>
    Public Shared Function GetInventoryItemsCerculationReport_DataTable(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, ByVal Store_ As Integer, ByVal ShowC1C2Cols_ As Boolean) As DataTable
        Dim rval As New DataTable("d")
        With rval.Columns
            .Add("itemcode", GetType(Integer))
            ' The zero defaults give new rows numeric starting values for the += accumulations
            ' below; without a default these columns would start as DBNull.
            .Add("startb", GetType(Decimal)).DefaultValue = 0
            .Add("purchases", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element purchasebill
            .Add("salesreturn", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element salesreturn
            .Add("transfersin", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element stoctktransfer,
            .Add("itemsin", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element  missing item,periodic act.defficiency
            ' totalin, totalout and endb are expression columns the DataTable recomputes. For
            ' example, startb 10, purchases 5, salesreturn 1 and sales 4 give totalin 6, totalout
            ' 4 and endb 12.
            .Add("totalin", GetType(Decimal), "purchases+salesreturn+transfersin+itemsin")
            .Add("sales", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element sales
            .Add("purchasesreturn", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element purchasebillreturn
            .Add("itemsout", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element missing item,periodic act.exceed
            .Add("transfersout", GetType(Decimal)).DefaultValue = 0 'quantities from accounting element stocktransfer
            .Add("totalout", GetType(Decimal), "sales+purchasesreturn+itemsout+transfersout")
            .Add("endb", GetType(Decimal), "startb+totalin-totalout")
            ' ratio stays 0 until the final loop fills it, once all quantities are in.
            .Add("ratio", GetType(Decimal)).DefaultValue = 0
            ' c1 and c2 exist only when this flag is set, and every later read or write of them is
            ' guarded by the same flag.
            If ShowC1C2Cols_ Then
                .Add("c1", GetType(Integer)).DefaultValue = 0
                .Add("c2", GetType(Integer)).DefaultValue = 0
            End If
        End With
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                ' Passing FromDate_ - 1 gives the balance up to the day before the interval, so
                ' moves on FromDate_ count once, in the interval columns and not in startb. Rows
                ' that share a key add into the same startb.
                For Each _rw As DataRow In GetInventoryReport(FromDate_ - 1, Store_, 0, 0, 0, 0, 0, Decimal.MinValue, Decimal.MaxValue, 0, 0, False, Nothing, False, False, ShowC1C2Cols_, "", True, False).Rows
                    If ShowC1C2Cols_ Then
                        ' The extra criterion keeps one row per item and c1/c2 combination. It is
                        ' built by concatenating the values from the source row.
                        Dim _NuRw As DataRow = GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", "and c1=" & _rw("c1") & " and c2=" & _rw("c2"))
                        _NuRw("c1") = _rw("c1")
                        _NuRw("c2") = _rw("c2")
                        ' Zero quantities are skipped, but the row is still created, so an item
                        ' with a zero opening balance still appears.
                        If Val(_rw("qty")) <> 0 Then _NuRw("startb") += _rw("qty")
                    Else
                        Dim _NuRw As DataRow = GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode")
                        If Val(_rw("qty")) <> 0 Then _NuRw("startb") += _rw("qty")
                    End If
                Next

                ' Grouping by doctype and side codes returns one sum per item and document kind,
                ' which the Select Case below needs in order to route each sum to its column.
                Dim grp As String = "i.itemcode,d.doctype,d.sidecode,d.InventorySideCode" & IIf(ShowC1C2Cols_, ",c1,c2", "")
                Dim fld As String = ""
                If ShowC1C2Cols_ Then fld &= ",c1,c2"

                ' Only moves on documents flagged hasmovement=1 count, and rows where qtyin equals
                ' qtyout are left out. BETWEEN makes both dates inclusive.
                Using cmd As New SqlClient.SqlCommand("select d.inventorysidecode,d.sidecode,sum(i.qtyin) as qin,SUM(i.qtyout) as qout,i.itemcode,d.doctype" & fld _
                                                      & " from ItemMoves i inner join documents d on d.serial=i.document" _
                                                      & " where i.qtyin<>i.qtyout and d.hasmovement=1 and i.movedate between @startx and @endx" _
                                                      & IIf(Store_ <> 0, " and i.store=@store", "") & " group by " & grp, con)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate_)
                        .AddWithValue("@endx", ToDate_)
                        ' The @store parameter is added only when the store clause is in the SQL
                        ' text, so the two always match.
                        If Store_ <> 0 Then .AddWithValue("@store", Store_)
                    End With
                    Dim Data_ As New DataTable("t")
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(Data_)
                    End Using
                    ' Each grouped row adds into the matching report row. GetOrCreate_TableRow
                    ' supplies that row, so the first move of an item creates it.
                    For Each _rw As DataRow In Data_.Rows
                        Dim _crit As String = ""
                        If ShowC1C2Cols_ Then _crit = " and c1=" & _rw("c1") & " and c2=" & _rw("c2")
                        Select Case _rw("doctype")
                            ' Exchange input is counted as a purchase, and exchange output below
                            ' is counted as a sale.
                            Case SystemEnums.EnumAccountingDocument_Type.Purchase_Bill, SystemEnums.EnumAccountingDocument_Type.Exchange_item_input
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    .Item("purchases") += _rw("qin")
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                End With
                            Case SystemEnums.EnumAccountingDocument_Type.Sales_bill, SystemEnums.EnumAccountingDocument_Type.Exchange_item_output
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    .Item("sales") += _rw("qout")
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                End With
                            Case SystemEnums.EnumAccountingDocument_Type.Purchases_Bill_Return
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    .Item("purchasesreturn") += _rw("qout")
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                End With
                            Case SystemEnums.EnumAccountingDocument_Type.Sales_Bill_Return
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    .Item("salesreturn") += _rw("qin")
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                End With
                            ' A transfer contributes both directions. With Store_ = 0, the out
                            ' side of one store and the in side of another land on the same item
                            ' row and cancel each other in endb.
                            Case SystemEnums.EnumAccountingDocument_Type.Stock_Transfer
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    .Item("transfersin") += _rw("qin")
                                    .Item("transfersout") += _rw("qout")
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                End With
                            ' An excess document counts as a purchase only when its inventory side
                            ' code is From_Suppliers. A side code of 0 or any other value counts
                            ' as a general item inflow.
                            Case SystemEnums.EnumAccountingDocument_Type.periodic_activity_Excess
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                    If _rw("inventorysidecode") = 0 Then 'if inventory only
                                        .Item("itemsin") += _rw("qin")
                                    Else
                                        Select Case CType(_rw("inventorysidecode"), SystemEnums.EnumInventory_In_Out_Document_SideCode)
                                            Case SystemEnums.EnumInventory_In_Out_Document_SideCode.From_Suppliers
                                                .Item("purchases") += _rw("qin")
                                            Case Else
                                                .Item("itemsin") += _rw("qin")
                                        End Select
                                    End If
                                End With
                            ' This mirrors the excess case: To_Clients counts as a sale, while
                            ' side code 0 or anything else counts as a general item outflow.
                            Case SystemEnums.EnumAccountingDocument_Type.missingitem
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                    If _rw("inventorysidecode") = 0 Then 'inventory only
                                        .Item("itemsout") += _rw("qout")
                                    Else
                                        Select Case CType(_rw("inventorysidecode"), SystemEnums.EnumInventory_In_Out_Document_SideCode)
                                            Case SystemEnums.EnumInventory_In_Out_Document_SideCode.To_Clients
                                                .Item("sales") += _rw("qout")
                                            Case Else
                                                .Item("itemsout") += _rw("qout")
                                        End Select
                                    End If
                                End With
                            ' Any other document type adds both its in and out quantities to the
                            ' general item columns.
                            Case Else
                                With GetOrCreate_TableRow(rval, _rw("itemcode"), "itemcode", _crit)
                                    If ShowC1C2Cols_ Then
                                        .Item("c1") = _rw("c1")
                                        .Item("c2") = _rw("c2")
                                    End If
                                    .Item("itemsout") += _rw("qout")
                                    .Item("itemsin") += _rw("qin")
                                End With
                        End Select
                    Next

                End Using
                ' ratio = totalout / (startb + totalin). For example, startb 10, totalin 6 and
                ' totalout 4 give 4 / 16 = 0.25. No output, or a zero denominator, gives 0, and
                ' the division runs only in the Else branch.
                For Each _rw As DataRow In rval.Rows
                    If _rw("totalout") = 0 Or _rw("totalin") + _rw("startb") = 0 Then _rw("ratio") = 0 Else _rw("ratio") = _rw("totalout") / (_rw("totalin") + _rw("startb"))
                Next

                ' AcceptChanges leaves every row in the Unchanged state, so the caller receives no
                ' pending edits.
                rval.AcceptChanges()
                Return rval
            Catch ex As Exception
                LogError(ex.ToString & ":: @ ReportsDB.GetInventoryItemsCerculationReport_DataTable")
                Return Nothing
            End Try
        End Using

    End Function


    ''' <summary>
    ''' BUild's A details Table of Items  that get NEgative Bal. Over the target Store in passed Date Interval,it Get those Items 
    ''' </summary>
    ''' <param name="_FromDate">From Date of Interval</param>
    ''' <param name="_ToDate">To Date of Interval</param>
    ''' <param name="_Store">StoreCode</param>
    ''' <returns>DataTable / Null</returns>
    ''' <remarks>it Get Items That Has Negative Bal. Over Any Transaction in passed Date Interval</remarks>
    Public Shared Function GetItemsWithNegativeBalancesWithinIntervalOverStoresReport_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _Store As Integer, ByVal _Supplier As Integer, ByVal _MainGroup As Integer, ByVal _SubGroup As Integer) As DataTable
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The item filter values are appended straight into the SQL text; no parameters
                ' are used.
                Dim cmdtxt As New Text.StringBuilder("select items.serial from items")
                With cmdtxt
                    .Append(" where status=").Append(EnumStatus.Active).Append(" and items.itemtype=").Append(ItemType.StandardItem)
                    ' An item is kept only when the database function returns -1 for it over this
                    ' store and date interval.
                    .Append("and dbo.ValidateItemTransOverStore_NegativeBalance(items.serial,").Append(_Store).Append(",").Append(_FromDate).Append(",").Append(_ToDate).Append(")=-1")
                    ' This limits the list to items that have at least one move in the store at
                    ' any date, not only within the interval.
                    .Append(" and items.serial in (select distinct itemcode from itemmoves where store=").Append(_Store).Append(")")

                    ' A value of 0 for supplier, main group or sub group means that filter is not
                    ' applied.
                    If _Supplier <> 0 Then .Append(" and items.supplier=").Append(_Supplier)
                    If _MainGroup <> 0 Then .Append(" and items.maingroup=").Append(_MainGroup)
                    If _SubGroup <> 0 Then .Append(" and items.subgroup=").Append(_SubGroup)
                End With

                ' The result has the single serial column, with one row per matching active
                ' standard item.
                Using da As New SqlClient.SqlDataAdapter(cmdtxt.ToString, con)
                    Dim Data_ As New DataTable("d")
                    da.Fill(Data_)
                    Return Data_
                End Using

            Catch ex As Exception
                LogError(ex.ToString & " :: @ReportsDB.GetItemsWithNegativeBalancesWithinIntervalOverStoresReport_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Sums quantities and values per item and store from ViewItemMovesAvgBPriceEvaluation within
    ''' the interval. It then appends opening balance rows to the same table. Both queries share one
    ''' filter string, and each filter argument of 0 means no filter. Errors are logged and give
    ''' Nothing.
    ''' </summary>
    Public Shared Function GetInventoryTotalActiveItemsTransactionValue_Basedon_AvgBPrice(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, ByVal Store_ As Integer, ByVal ItemCode_ As Integer, ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal ItemSupplier_ As Integer) As DataTable
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The fragments use the alias im, so both queries below must keep that alias for
                ' the filter to stay valid.
                Dim _ExcFltrcmd As String = IIf(Store_ = 0, "", " and im.store=" & Store_) _
                                            & IIf(ItemCode_ = 0, "", " and im.itemcode=" & ItemCode_) _
                                            & IIf(MainGroup_ = 0, "", " and im.itemcode in (Select serial from items where maingroup=" & MainGroup_ & ")") _
                                            & IIf(SubGroup_ = 0, "", " and im.itemcode in (Select serial from items where subgroup=" & SubGroup_ & ")") _
                                            & IIf(ItemSupplier_ = 0, "", " and im.itemcode in (Select serial from items where supplier=" & ItemSupplier_ & ")")

                Using cmd As New SqlClient.SqlCommand("select im.itemcode,im.store,sum(im.qtyin) as qtyin,sum(im.qtyout) as qtyout,sum(im.valuein) as valuein,sum(im.valueout) as valueout from ViewItemMovesAvgBPriceEvaluation im" _
                                                      & " where im.qtyin<>im.qtyout and im.movedate between @fromdate and @todate" & _ExcFltrcmd _
                                                      & " group by im.itemcode,im.store", con)
                    With cmd.Parameters
                        .AddWithValue("@fromdate", FromDate_)
                        .AddWithValue("@todate", ToDate_)
                    End With
                    Dim rval As New DataTable("d")
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        ' da.SelectCommand is cmd itself, so the 600-second timeout also applies
                        ' when cmd is reused for the second query.
                        da.SelectCommand.CommandTimeout = 600
                        da.Fill(rval)
                    End Using

                    ' The opening balance is the net quantity before @fromdate times the average
                    ' buying price on the day before. For example, a net 12 at an average of 3.5
                    ' gives a startbvalue of 42. @todate stays bound but is not referenced in this
                    ' text.
                    cmd.CommandText = "select im.itemcode,im.store,SUM(qtyin-qtyout) as startb,(SUM(qtyin-qtyout) * dbo.GetAVGBPrice(im.itemcode,@fromdate-1,im.store)) as startbvalue from ViewItemMovesAvgBPriceEvaluation im " _
                                      & " where qtyin<>qtyout and movedate<@fromdate" & _ExcFltrcmd _
                                      & " group by im.itemcode,im.store"

                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        ' This Fill has no primary key to merge on, so opening balance rows are
                        ' added as separate rows with the new startb and startbvalue columns. The
                        ' caller must combine the rows per item and store.
                        da.Fill(rval)
                    End Using

                    FlatDataTableToRemoveDBNull(rval, True)
                    Return rval
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @ReportsDB.GetInventoryTotalItemsTransactionValue_Basedon_AvgBPrice")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' With Document_ 0, the price comes from the database function for the date. Otherwise it is
    ''' the avgbprice stored on that document's move for the item and store, and OnDate_ is bound
    ''' but not used in that query.
    ''' </summary>
    Public Shared Function GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling(OnDate_ As Integer, ItemCode_ As Integer, Store_ As Integer, Optional Document_ As Integer = 0) As Decimal
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                con.Open()
                If Document_ = 0 Then
                    Using cmd As New SqlClient.SqlCommand("select dbo.GetItemAvgBPriceOnDate(@storecode,@itemcode,@ondate)", con)
                        With cmd.Parameters
                            .AddWithValue("@itemcode", ItemCode_)
                            .AddWithValue("@storecode", Store_)
                            .AddWithValue("@ondate", OnDate_)
                        End With
                        ' ExecuteScalar gives Nothing when no row matches, and that converts to 0.
                        ' A database null fails the conversion and lands in the Catch, which logs
                        ' it and rethrows, as it does any database error.
                        GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling = cmd.ExecuteScalar
                    End Using
                Else
                    ' ISNULL turns a stored null price into 0. If several moves match,
                    ' ExecuteScalar takes the first row's value.
                    Using cmd As New SqlClient.SqlCommand("select isnull(avgbprice,0) from itemmoves where qtyin<>qtyout and itemcode=@itemcode and store=@storecode and document=@document", con)
                        With cmd.Parameters
                            .AddWithValue("@itemcode", ItemCode_)
                            .AddWithValue("@storecode", Store_)
                            .AddWithValue("@ondate", OnDate_)
                            .AddWithValue("@document", Document_)
                        End With
                        GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling = cmd.ExecuteScalar
                    End Using
                End If
                con.Close()
            Catch ex As Exception
                LogError(ex.ToString & " :: @ReportsDB.GetSpecificItemAvgBPriceOnDate_WithoutExceptionHandling")
                ' The exception is rethrown after logging, so the caller must handle failures.
                Throw
            End Try
        End Using

    End Function

    ''' <summary>
    ''' Returns one row per cost center with income summed into qtyin and cost summed into qtyout.
    ''' It returns Nothing when the totals query failed.
    ''' </summary>
    Public Shared Function GetCostCentersProfitReport(ByVal FromDate As Integer, ByVal toDate As Integer, ByVal ShowUnAllocatedRecords As Boolean, ByVal _Branch As Integer) As DataTable
        ' Cost and income are both requested, so rows with profit 1 and profit -1 are both
        ' available for the sums below.
        Using _dt As DataTable = GetCostCentersTotalsRep(FromDate, toDate, ShowUnAllocatedRecords, True, True, _Branch)
            ' GetCostCentersTotalsRep reports an error by returning a table named "err", not
            ' Nothing.
            If _dt.TableName = "err" Then Return Nothing
            Dim rdt As DataTable = GetUniqueTable(_dt, "cc")
            With rdt.Columns
                .Add("qtyin", GetType(Decimal))
                .Add("qtyout", GetType(Decimal))
            End With

            For Each _rw As DataRow In rdt.Rows
                ' A sum over no rows is DBNull, and its ToString is empty, which Val turns into 0.
                ' For example, cc 5 with (profit 1, 250) and (profit -1, 90) gives qtyin 250 and
                ' qtyout 90.
                _rw("qtyin") = Val(_dt.Compute("sum(amount)", "profit=1 and cc=" & _rw("cc")).ToString)
                _rw("qtyout") = Val(_dt.Compute("sum(amount)", "profit=-1 and cc=" & _rw("cc")).ToString)
            Next
            rdt.AcceptChanges()
            Return rdt
        End Using
    End Function

    ''' <summary>
    ''' Returns cc, amount and profit totals per cost center and profit sign. Each False flag
    ''' removes its category: unallocated rows (cc 0), cost (profit -1) or income (profit 1).
    ''' </summary>
    Public Shared Function GetCostCentersTotalsRep(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal ShowUnAllocatedRecords As Boolean, ByVal ShowCost As Boolean, ByVal ShowIncome As Boolean, ByVal _Branch As Integer) As DataTable
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                ' A _Branch of 0 takes all cost centers. Otherwise it keeps cost centers whose
                ' entity belongs to that branch or to branch -1.
                Using cmd As New SqlClient.SqlCommand("select cc,sum(amount) as amount,profit from ccview where movedate between @startx and @endx " _
                                                      & IIf(ShowUnAllocatedRecords, "", " and cc<>0") _
                                                      & IIf(ShowCost, "", " and profit<>-1") _
                                                      & IIf(ShowIncome, "", " and profit<>1") _
                                                      & IIf(_Branch = 0, "", " and cc in (select serial from entities where branch in (-1," & _Branch & "))") _
                                                      & " group by cc,profit", con)
                    With cmd.Parameters
                        .AddWithValue("@startx", FromDate)
                        .AddWithValue("@endx", ToDate)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        ' The timeout comes from the long-query setup key read through the same
                        ' connection string.
                        da.SelectCommand.CommandTimeout = SoftexSetupKeys.GetLongQueries_CommandTimeOut(GetConStr)
                        Dim Data_ As New DataTable("d")
                        da.Fill(Data_)
                        Return Data_
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                ' Returning an empty table named "err" lets callers check TableName instead of
                ' testing for Nothing.
                Return New DataTable("err")
            End Try
        End Using
    End Function

End Class
