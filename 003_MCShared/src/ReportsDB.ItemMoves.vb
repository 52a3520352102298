' Builds and runs SQL Server report queries over item moves and documents. Each shared function
' assembles its SQL text from the filters passed in and fills a DataTable named "d" through a
' SqlDataAdapter. The connection comes from GetConStr or from a given connection string. Zero,
' negative or Nothing filter arguments generally mean no filter; other values are appended either
' inline or as named parameters. GetTotalItemTransReport calls GetInvnetoryBatchesReport to supply
' per-batch opening balances when totals are grouped by batch number. On a failed query the
' functions log or raise the error and return Nothing, so callers must check the result.
Imports System.Text
Imports MC_Shared.SystemEnums
Imports MC_Shared.SharedFunctions
Imports SoftexEngine.OptionalParameters
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexLangEngine
Imports MC_Shared.Translations

Partial Public Class ReportsDB
    '' Gets Detailed Items Moves over a specific date range.
    Public Shared Function GetDetailedItemMovesReportDataTable(ByVal FromDate As Integer, ByVal ToDate As Integer, ByVal DocTypes As List(Of Integer), ByVal SideCode As Integer, ByVal Store As Integer, _
                                                               ByVal ItemsBySupplier As Integer, ByVal ItemsByMainGroup As Integer, ByVal ItemsBySubGroup As Integer, ByVal Document As Integer, ByVal ItemCode As Integer, _
                                                               ByVal ShowDualQtyField As Boolean, ByVal AllowDualQty As Boolean, ByVal ShowFlatSideNameField As Boolean, _
                                                               ByVal CC As Integer, ByVal Activity As Integer, _
                                                               Optional ByVal StoresList As List(Of Integer) = Nothing, _
                                                               Optional ByVal MainGroupsList As List(Of Integer) = Nothing, _
                                                               Optional ByVal SubGroupsList As List(Of Integer) = Nothing, Optional ByVal BatchNo As String = "", _
                                                               Optional ByVal BaseDocument As Integer = 0, _
                                                               Optional ByVal _ShowQtyin_equal_Qtyout_rows As Boolean = False, Optional ByVal _ShowBatchNoColumn As Boolean = False, Optional ByVal _ShowSubAccountsforCC_and_Activities As Boolean = False, Optional ByVal _ShowCC_Column As Boolean = False, Optional ByVal _ShowActivity_Column As Boolean = False) As DataTable
        ' Returns one row per item move dated between FromDate and ToDate inclusive, joined to its
        ' document and item, ordered by move date then document serial. The select list depends on
        ' the flags, so code reading columns must use the same flags: the qty columns come in one
        ' of two shapes, and sidename, batchno, cc and activity appear only when asked for.
        ' DocTypes must be a list, not Nothing, since its Count is read; an empty list adds no doc
        ' type filter.
        Dim DT As New DataTable("d")
        Dim sql As New StringBuilder("select i.serial,i.movedate,i.itemcode,")
        With sql
            If ShowDualQtyField Then
                .Append("i.qtyin,i.qtyout,")
                If AllowDualQty Then
                    .Append("i.qty2in,i.qty2out,")
                End If

            Else
                ' Folds the in and out quantities into one qty column. For qtyin=5, qtyout=0 it
                ' gives 5; for 0 and 3 it gives 3; when both sides are equal, for example 2 and 2,
                ' it gives 2 rather than 4.
                .Append("(case i.qtyin when i.qtyout then i.qtyin else i.qtyin+i.qtyout end) as qty,")
                If AllowDualQty Then
                    ' Same folding for the second quantity, so qty2 follows the same rule as qty.
                    .Append("(case i.qty2in when i.qty2out then i.qty2in else i.qty2in+i.qty2out end) as qty2,")
                End If
            End If
            If ShowFlatSideNameField Then
                .Append("d.movetext as sidename,")
            End If
            If _ShowBatchNoColumn Then .Append("i.batchno,")
            If _ShowCC_Column Then
                .Append("d.cc,")
            End If
            If _ShowActivity_Column Then
                .Append("d.activity,")
            End If
            ' These always-present columns come last with no trailing comma, which is why every
            ' optional column above ends with a comma.
            .Append("i.price,i.salestaxes,i.store,i.remarks,d.code,d.sidecode,d.doctype")
            ' The items join serves the supplier and group filters below; because it is an inner
            ' join, a move whose item row is missing drops out of the result.
            .Append(" from (itemmoves i inner join documents d on d.serial=i.document) inner join items on items.serial=i.itemcode where i.movedate between ")
            .Append(FromDate).Append(" and ").Append(ToDate)
            ' By default, moves whose in and out quantities are equal are left out, including rows
            ' where both are zero.
            If Not _ShowQtyin_equal_Qtyout_rows Then .Append(" and i.qtyin<>i.qtyout")
            ' A list that is Nothing adds no filter. A given list becomes a comma-separated IN
            ' list through GetListOfIntegersForSQL and is combined by AND with the single Store
            ' filter below, so a row must match both.
            If Not IsNothing(StoresList) Then
                .Append(" and i.store in (" & GetListOfIntegersForSQL(StoresList) & ")")
            End If
            If Not IsNothing(MainGroupsList) Then
                .Append(" and items.maingroup in (" & GetListOfIntegersForSQL(MainGroupsList) & ")")
            End If
            If Not IsNothing(SubGroupsList) Then
                .Append(" and items.subgroup in (" & GetListOfIntegersForSQL(SubGroupsList) & ")")
            End If
            ' The batch number goes in as a parameter, not inline; blank or whitespace-only values
            ' mean no batch filter. The same test guards the AddWithValue call further down, so
            ' the two must change together.
            If BatchNo.Trim.Length > 0 Then .Append(" and i.batchno=@batchno")
            If DocTypes.Count > 0 Then
                .Append(" and d.doctype in(")
                ' FirstTime puts commas only between values, so DocTypes {1, 5} becomes d.doctype
                ' in(1,5).
                Dim FirstTime As Boolean = True
                For Each DocType As Integer In DocTypes
                    If FirstTime Then
                        FirstTime = False
                    Else
                        .Append(",")
                    End If
                    .Append(DocType)
                Next
                .Append(")")
            End If
            If BaseDocument <> 0 Then
                .Append(" and d.basedocument=").Append(BaseDocument)
            End If

            If CC <> 0 Then

                ' With sub accounts on, the filter matches every entity whose treecode starts with
                ' the chosen entity's treecode, so a chosen treecode of 01 also matches 0102 and
                ' 010203. Without it, only the exact serial matches.
                If _ShowSubAccountsforCC_and_Activities Then
                    .Append(" and d.cc in (Select serial from entities where treecode like (select treecode from entities where serial=").Append(CC).Append(") + '%')")
                Else
                    .Append(" and d.cc=").Append(CC)
                End If
            End If
            If Activity <> 0 Then
                If _ShowSubAccountsforCC_and_Activities Then
                    .Append(" and d.activity in (Select serial from entities where treecode like (select treecode from entities where serial=").Append(Activity).Append(") + '%')")
                Else
                    .Append(" and d.activity=").Append(Activity)
                End If

            End If
            ' SideCode and Store filter on any nonzero value. ItemCode and the supplier and group
            ' filters apply only when greater than zero, so a negative value there means no
            ' filter.
            If SideCode <> 0 Then .Append(" and d.sidecode=").Append(SideCode)
            If Store <> 0 Then .Append(" and i.store=").Append(Store)
            If ItemCode > 0 Then .Append(" and i.itemcode=").Append(ItemCode)

            If ItemsBySupplier > 0 Then
                .Append(" and items.supplier=").Append(ItemsBySupplier)
            End If
            If ItemsByMainGroup > 0 Then
                .Append(" and items.maingroup=").Append(ItemsByMainGroup)
            End If
            If ItemsBySubGroup > 0 Then
                .Append(" and items.subgroup=").Append(ItemsBySubGroup)
            End If
            .Append(" order by i.movedate,d.serial")
        End With
        ' Errors are logged and Nothing is returned instead of the table, so callers must test the
        ' result. The Finally block empties the builder whether or not the fill succeeds.
        Using Con As New SqlClient.SqlConnection(GetConStr)
            Try
                Using da As New SqlClient.SqlDataAdapter(sql.ToString, Con)
                    With da.SelectCommand.Parameters
                        If BatchNo.Trim.Length > 0 Then .AddWithValue("@batchno", BatchNo)
                    End With
                    da.Fill(DT)
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " Source:: ReportsDB.GetDetailedItemMovesReportDataTable")
                DT = Nothing
            Finally
                sql.Length = 0
            End Try
        End Using
        Return DT
    End Function
    Public Shared Function GetTotalItemTransReport(ByVal FromDate_ As Integer, ByVal ToDate_ As Integer, ByVal Store_ As Integer, _
                                                         ByVal MainGroup_ As Integer, ByVal SubGroup_ As Integer, ByVal ItemSupplier_ As Integer, ByVal TreeGroup_ As Integer, _
                                                         ByVal ShowStartBalance_ As Boolean, _
                                                         ByVal GroupTotalsByBatchNo_ As Boolean, Optional ByVal StoresList_ As List(Of Integer) = Nothing, Optional ByVal _MainGroupsList As List(Of Integer) = Nothing, Optional ByVal _SubGroupsList As List(Of Integer) = Nothing, Optional ByVal BatchNo_ As String = "", _
                                                         Optional ByVal ShowQtyinTotal_ As Boolean = True, Optional ByVal ShowQtyOutTotal_ As Boolean = True, Optional ByVal Doctypes_ As List(Of Integer) = Nothing, Optional ByVal ShowQtyInEqualQtyOutRows_ As Boolean = False, Optional ByVal ShowTransTotalValueField_ As Boolean = False, Optional ByVal _ItemGroup3 As Integer = 0, Optional ByVal ITemGroup4_ As Integer = 0, Optional ByVal BranchCode_ As Integer = 0, Optional ByVal SideCode_ As Integer = 0, Optional ByVal ShowDualQtyCols_ As Boolean = False) As DataTable
        ' Returns totals per item, or per item and batch when GroupTotalsByBatchNo_ is set, over
        ' moves between FromDate_ and ToDate_ inclusive. Which sum columns appear follows the Show
        ' flags. When opening balances are wanted and totals are by batch, the SQL leaves them out
        ' and they are filled in afterwards from GetInvnetoryBatchesReport.
        Dim DT As New DataTable("d")
        Using con As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim sqMain As New StringBuilder("")
                With sqMain
                    ' The @treetext variable declared here is read by the tree group filter near
                    ' the end, which matches every tree group whose treetext starts with this
                    ' one's.
                    If TreeGroup_ > 0 Then '' get treetext 
                        .Append("declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=").Append(TreeGroup_).Append(";")
                    End If
                    .Append("select im.itemcode")
                    If ShowQtyinTotal_ Then .Append(",sum(im.qtyin) as qtyin")
                    If ShowQtyOutTotal_ Then .Append(",sum(im.qtyout) as qtyout")
                    ' Value per move uses the same folding as the detailed report: qtyin=4,
                    ' qtyout=0, price=2.5 gives 10; qtyin=qtyout=3 at price 2 gives 6.
                    If ShowTransTotalValueField_ Then .Append(",sum(case im.qtyin when im.qtyout then im.qtyin*im.price else (im.qtyin+im.qtyout)*im.price end) as amount")
                    If ShowDualQtyCols_ Then
                        If ShowQtyinTotal_ Then .Append(",sum(im.qty2in) as qty2in")
                        If ShowQtyOutTotal_ Then .Append(",sum(im.qty2out) as qty2out")
                    End If
                    If GroupTotalsByBatchNo_ Then .Append(",im.batchno")
                    ' The opening balance is a correlated subquery per item: the sum of
                    ' qtyin-qtyout over all moves before @startx, which is FromDate_, limited to
                    ' Store_ when it is nonzero. Moves of +10 and -4 before the range give startb
                    ' 6; an item with no earlier moves gets 0 through isnull. Only Store_ narrows
                    ' this sum; the branch, store list, doc type and side filters do not.
                    If ShowStartBalance_ And Not GroupTotalsByBatchNo_ Then '' do not show startbalance if we want totals by batchnos
                        .Append(",isnull((select sum(qtyin-qtyout) from itemmoves where itemcode=im.itemcode and movedate<@startx").Append(IIf(Store_ = 0, "", " and store=" & Store_)).Append("),0) as startb")
                        If ShowDualQtyCols_ Then
                            .Append(",isnull((select sum(qty2in-qty2out) from itemmoves where itemcode=im.itemcode and movedate<@startx").Append(IIf(Store_ = 0, "", " and store=" & Store_)).Append("),0) as start2b")
                        End If
                    End If
                    .Append(" from (itemmoves im inner join items i on i.serial=im.itemcode) inner join documents d on d.serial=im.document where im.movedate between ")
                    .Append(FromDate_).Append(" and ").Append(ToDate_)
                    ' A zero branch falls back to the user's branch when one is set. This replaced
                    ' value is also what is later passed to GetInvnetoryBatchesReport for the
                    ' batch opening balances.
                    If BranchCode_ = 0 And (StartupRoutines.UserBranchCode > 0) Then
                        BranchCode_ = StartupRoutines.UserBranchCode
                    End If
                    If BranchCode_ <> 0 Then
                        .Append(" and im.store in (select serial from stores where branch=").Append(BranchCode_).Append(")")
                    End If
                    If Not ShowQtyInEqualQtyOutRows_ Then .Append(" and im.qtyin<>im.qtyout")
                    ' Hiding a total column also restricts the rows: without the in column only
                    ' moves with qtyin=0 are summed, and without the out column only moves with
                    ' qtyout=0. Hiding both keeps only moves with zero on both sides, which the
                    ' qtyin<>qtyout filter above then removes unless ShowQtyInEqualQtyOutRows_ is
                    ' set.
                    If Not ShowQtyinTotal_ Then .Append(" and im.qtyin=0")
                    If Not ShowQtyOutTotal_ Then .Append(" and im.qtyout=0")
                    '' How come store is a list ?! because some reports show items that belong to a list of stores specified by the branch
                    If Store_ <> 0 Then .Append(" and im.store=").Append(Store_)
                    If Not IsNothing(StoresList_) Then
                        .Append(" and im.store in (").Append(GetListOfIntegersForSQL(StoresList_)).Append(")")
                    End If

                    If MainGroup_ > 0 Then .Append(" and i.maingroup=").Append(MainGroup_)
                    If _ItemGroup3 > 0 Then
                        .Append(" and i.group3=").Append(_ItemGroup3)
                    End If
                    If ITemGroup4_ > 0 Then
                        .Append(" and i.group4=").Append(ITemGroup4_)
                    End If
                    If Not IsNothing(_MainGroupsList) Then
                        .Append(" and i.maingroup in (").Append(GetListOfIntegersForSQL(_MainGroupsList)).Append(")")
                    End If
                    If SubGroup_ > 0 Then .Append(" and i.subgroup=").Append(SubGroup_)
                    If Not IsNothing(_SubGroupsList) Then
                        .Append(" and i.subgroup in (").Append(GetListOfIntegersForSQL(_SubGroupsList)).Append(")")
                    End If
                    If ItemSupplier_ > 0 Then .Append(" and i.supplier=").Append(ItemSupplier_)
                    If TreeGroup_ <> 0 Then
                        .Append(" and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')")
                    End If
                    If BatchNo_.Trim.Length > 0 Then
                        .Append(" and im.batchno=@batchno")
                    End If
                    ' Unlike the detailed report, Doctypes_ may be Nothing here; Nothing or an
                    ' empty list adds no filter.
                    If Not IsNothing(Doctypes_) AndAlso Doctypes_.Count > 0 Then .Append(" and d.doctype in (").Append(GetListOfIntegersForSQL(Doctypes_)).Append(")")
                    If SideCode_ <> 0 Then .Append(" and d.sidecode=").Append(SideCode_)
                    '' Grouping Now
                    .Append(" group by im.itemcode")
                    ' The group by must list batchno whenever the select list does, which is why
                    ' both are driven by GroupTotalsByBatchNo_.
                    If GroupTotalsByBatchNo_ Then
                        .Append(",im.batchno")
                    End If
                End With
                Using cmd As New SqlClient.SqlCommand(sqMain.ToString, con)
                    With cmd.Parameters
                        If BatchNo_.Trim.Length > 0 Then
                            .AddWithValue("@batchno", BatchNo_)
                        End If
                        ' @startx is read only by the opening balance subqueries.
                        .AddWithValue("@startx", FromDate_)
                        .AddWithValue("@endx", ToDate_)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(DT)
                    End Using
                    ' Batch opening balances come from GetInvnetoryBatchesReport with a till date
                    ' of FromDate_ - 1. Since that date test is inclusive, this covers exactly the
                    ' moves before FromDate_. Its rows are split per item code but not per store,
                    ' and it keeps only active non-service items whose batch balance is nonzero.
                    If GroupTotalsByBatchNo_ And ShowStartBalance_ Then
                        ' The startb column is added and set to 0 for every row, so batches with
                        ' no opening stock show 0 rather than DBNull.
                        DT.Columns.Add("startb", GetType(Decimal))
                        For Each R As DataRow In DT.Rows
                            R("startb") = 0
                        Next

                        '' Now we need to calculate start balance
                        For Each RBatch As DataRow In GetInvnetoryBatchesReport(New OptionalInteger(True, FromDate_ - 1), BranchCode_, Store_, 0, BatchNo_, ItemSupplier_, MainGroup_, SubGroup_, _ItemGroup3, ITemGroup4_, TreeGroup_, New OptionalDecimal(False, 0D), New OptionalDecimal(False, 0D), False, True, StoresList_, _MainGroupsList, _SubGroupsList).Rows
                            ' The default view locates the row for this item and batch. Single
                            ' quotes in the batch number are doubled, so a value such as A'1 stays
                            ' a valid filter literal.
                            DT.DefaultView.RowFilter = "itemcode=" & RBatch("itemcode") & " and batchno='" & RBatch("batchno").ToString.Replace("'", "''") & "'"
                            If DT.DefaultView.Count > 0 Then
                                DT.DefaultView(0)("startb") = RBatch("qty")
                            Else '' we must add the row
                                ' A batch that had opening stock but no moves in the range gets a
                                ' new row with zero in and out totals; the amount and second
                                ' quantity columns, if selected, stay DBNull.
                                Dim newR As DataRow = DT.NewRow
                                With newR
                                    .Item("itemcode") = RBatch("itemcode")
                                    .Item("batchno") = RBatch("batchno")
                                    If ShowQtyinTotal_ Then .Item("qtyin") = 0
                                    If ShowQtyOutTotal_ Then .Item("qtyout") = 0
                                    .Item("startb") = RBatch("qty")
                                End With
                                DT.Rows.Add(newR)
                            End If
                        Next
                        ' Clearing the filter leaves the returned table's default view showing all
                        ' rows, and AcceptChanges marks the added rows as unchanged.
                        DT.DefaultView.RowFilter = ""
                        DT.AcceptChanges()
                    End If
                End Using
            Catch ex As Exception
                ' The error goes through ThrowError; if control comes back, Nothing is returned.
                ThrowError(ex.ToString & " ::Source: ReportsDB.GetTotalItemTransReportOverStore")
                DT = Nothing
            End Try
        End Using
        Return DT
    End Function
    Public Shared Function GetInvnetoryBatchesReport(ByVal TillDate_ As OptionalInteger, ByVal BranchCode_ As Integer, ByVal StoreCode_ As Integer, ByVal ItemCode_ As Integer, ByVal BatchNo As String, _
                                                     ByVal Supplier As Integer, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal Group3 As Integer, ByVal Group4 As Integer, ByVal TreeGroup As Integer, ByVal ShowStockMoreThan As OptionalDecimal, ByVal ShowStockLessThan As OptionalDecimal, _
                                                     ByVal GetSeperate_Inventory_Record_For_Each_Store As Boolean, ByVal GetSeperate_Inventory_Record_For_Each_ItemCode As Boolean, Optional ByVal StoresList As List(Of Integer) = Nothing, Optional ByVal MainGroupsList As List(Of Integer) = Nothing, Optional ByVal SubGroupsList As List(Of Integer) = Nothing) As DataTable
        ' Returns the stock balance, qtyin minus qtyout, per batch number, optionally split per
        ' item and per store. Only active non-service items are included, and when the till date
        ' is enabled only moves up to and including that date. Most filters go in as named
        ' parameters, while the list filters are inlined as IN lists. Errors are logged and
        ' Nothing is returned.
        Try
            Dim DT As New DataTable("d")
            Using Con As New SqlClient.SqlConnection(GetConStr)
                Dim havingstr As String = ""
                ' The two stock bounds are combined with OR, so more than 10 and less than 2 keeps
                ' batches whose balance is above 10 or below 2. With neither bound, only batches
                ' with a nonzero balance are kept.
                If ShowStockMoreThan.Enabled Then
                    havingstr = havingstr & "sum(im.qtyin-im.qtyout)>@morethan"
                End If
                If ShowStockLessThan.Enabled Then
                    If havingstr.Length > 0 Then
                        havingstr = havingstr & " or "
                    End If
                    havingstr = havingstr & "sum(im.qtyin-im.qtyout)<@lessthan"
                End If
                If havingstr.Length = 0 Then
                    havingstr = "sum(im.qtyin-im.qtyout)<>0" '' Only items that still have stock qty.
                End If
                '' Now structuring extra filters
                Dim extrafilters As String = ""
                ' Each filter appended here or in the command text needs a matching parameter
                ' added below under the same condition; @itemcode is the only parameter used
                ' inside extrafilters.
                If ItemCode_ <> 0 Then
                    extrafilters &= " and im.itemcode=@itemcode"
                End If
                If Not IsNothing(StoresList) Then
                    extrafilters &= " and im.store in (" & GetListOfIntegersForSQL(StoresList) & ")"
                End If
                If Not IsNothing(MainGroupsList) Then
                    extrafilters &= " and i.maingroup in (" & GetListOfIntegersForSQL(MainGroupsList) & ")"
                End If
                If Not IsNothing(SubGroupsList) Then
                    extrafilters &= " and i.subgroup in (" & GetListOfIntegersForSQL(SubGroupsList) & ")"
                End If
                ' The select list and the group by both take the item code and store columns from
                ' the same two flags, which keeps every selected column grouped or aggregated. The
                ' second quantity sum is selected only when the setup key allowdualqty is on.
                ' @treetext is loaded from @treegroup at the start of the batch and then used as a
                ' prefix for the treetext match.
                Using cmd As New SqlClient.SqlCommand(IIf(TreeGroup > 0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;", "") & _
                    "select im.batchno,sum(im.qtyin-im.qtyout) as qty" & IIf(SoftexSetupCode.CheckKey("allowdualqty"), ",sum(im.qty2in-im.qty2out) as qty2", "") & IIf(GetSeperate_Inventory_Record_For_Each_ItemCode, ",im.itemcode", "") & IIf(GetSeperate_Inventory_Record_For_Each_Store, ",im.store", "") & _
                    " from itemmoves as im inner join items as i on i.serial=im.itemcode where i.status=1 and i.itemtype<>" & ItemType.Service & _
                                                      IIf(TillDate_.Enabled, " and im.movedate<=@tilldate", "") & IIf(StoreCode_ = 0, "", " and im.store=@store") & IIf(BatchNo.Trim.Length > 0, " and im.batchno=@batchno", "") & IIf(MainGroup = 0, "", " and i.maingroup=@maingroup") & IIf(SubGroup = 0, "", " and i.subgroup=@subgroup") & _
                                                      IIf(Group3 = 0, "", " and i.group3=@group3") & IIf(Group4 = 0, "", " and i.group4=@group4") & IIf(Supplier = 0, "", " and i.supplier=@supplier") & IIf(BranchCode_ = 0, "", " and im.store in (select serial from stores where branch=@branch)") & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") & extrafilters & _
                                                      " group by im.batchno" & IIf(GetSeperate_Inventory_Record_For_Each_Store, ",im.store", "") & IIf(GetSeperate_Inventory_Record_For_Each_ItemCode, ",im.itemcode", "") & " having " & havingstr, Con)
                    With cmd.Parameters
                        If ItemCode_ <> 0 Then .AddWithValue("@itemcode", ItemCode_)
                        ' The till date value is added only when enabled, matching the inclusive
                        ' movedate test in the command text.
                        If TillDate_.Enabled Then .AddWithValue("@tilldate", TillDate_.Value)
                        If StoreCode_ <> 0 Then
                            .AddWithValue("@store", StoreCode_)
                        End If
                        If BatchNo.Trim.Length > 0 Then
                            .AddWithValue("@batchno", BatchNo)
                        End If
                        If MainGroup <> 0 Then
                            .AddWithValue("@maingroup", MainGroup)
                        End If
                        If SubGroup <> 0 Then .AddWithValue("@subgroup", SubGroup)
                        If Group3 <> 0 Then .AddWithValue("@group3", Group3)
                        If Group4 <> 0 Then .AddWithValue("@group4", Group4)
                        If ShowStockMoreThan.Enabled Then
                            .AddWithValue("@morethan", ShowStockMoreThan.Value)
                        End If
                        If ShowStockLessThan.Enabled Then
                            .AddWithValue("@lessthan", ShowStockLessThan.Value)
                        End If
                        If Supplier <> 0 Then
                            .AddWithValue("@supplier", Supplier)
                        End If
                        If BranchCode_ <> 0 Then .AddWithValue("@branch", BranchCode_)
                        If TreeGroup <> 0 Then .AddWithValue("@treegroup", TreeGroup)
                    End With
                    Using da As New SqlClient.SqlDataAdapter(cmd)
                        da.Fill(DT)
                    End Using
                End Using
            End Using
            ' AcceptChanges leaves the filled rows in the unchanged state before the table is
            ' returned.
            DT.AcceptChanges()
            Return DT
        Catch ex As Exception
            LogError(ex.ToString & " :: @ReportsDB.GetInvnetoryBatchesReport")
            Return Nothing
        End Try
    End Function
    Public Shared Function GetDocumentsNetAmountDailyStats_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, Optional ByVal _DocType As EnumDocTypes = EnumDocTypes.Items_In_Doc, Optional ByVal _Store As Integer = 0, Optional ByVal _ConnStr As String = "") As DataTable
        ' Sums each document's net value, amount plus sales taxes plus additions minus discount,
        ' per move date between _FromDate and _ToDate inclusive, filtered by doc type and, when
        ' nonzero, by store. A blank or whitespace _ConnStr falls back to GetConStr. A document
        ' with amount 100, taxes 15, additions 5 and discount 10 adds 110 to its day. Days with no
        ' documents produce no row.
        Using Con As New SqlClient.SqlConnection(IIf(_ConnStr.Trim.Length = 0, GetConStr, _ConnStr))
            Try

                Using da As New SqlClient.SqlDataAdapter("select movedate,isnull(sum(amount+salestaxes+additions-discount),0) as v from documents where movedate between @startx and @endx" & IIf(IsNothing(_DocType), "", " and documents.doctype=" & _DocType) & IIf(_Store = 0, "", " and documents.store=" & _Store) & " group by movedate", Con)
                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @MC_Shared.Reportsdb.GetDocumentsNetAmountDailyStats_DataTable")
                Return Nothing
            End Try
        End Using
    End Function
    Public Shared Function GetTotalDocumentsNetAmount_OverSideCode_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, Optional ByVal _DocType As EnumDocTypes = EnumDocTypes.Items_In_Doc, Optional ByVal _Store As Integer = 0) As DataTable
        ' Same net value sum as the daily stats query, but one row per side code, always on the
        ' GetConStr connection. Errors go through ThrowError, and Nothing is returned if control
        ' comes back.
        Using Con As New SqlClient.SqlConnection(GetConStr)

            Using da As New SqlClient.SqlDataAdapter("select sidecode,isnull(sum(amount+salestaxes+additions-discount),0) as v from documents where movedate between @startx and @endx" & IIf(IsNothing(_DocType), "", " and documents.doctype=" & _DocType) & IIf(_Store = 0, "", " and documents.store=" & _Store) & " group by sidecode", Con)
                Try

                    With da.SelectCommand.Parameters
                        .AddWithValue("@startx", _FromDate)
                        .AddWithValue("@endx", _ToDate)
                    End With
                    Dim dt As New DataTable("d")
                    da.Fill(dt)
                    Return dt
                Catch ex As Exception
                    ThrowError(ex.ToString & " :: @MC_Shared.Reportsdb.GetDocumentsNetAmountDailyStats_DataTable")
                    Return Nothing
                End Try
            End Using
        End Using
    End Function
End Class
