' Builds and runs stock report queries over the item movement ledger (itemmoves joined to items)
' and returns each result as a DataTable named "d". Every method follows the same path. Optional
' filters become SQL fragments, and a matching parameter is added for each fragment. The text then
' runs through a SqlDataAdapter on a new connection from GetConStr. A balance is always the sum of
' qtyin minus qtyout; zero means "no filter" for id arguments, while the date and stock limits use
' Integer.MaxValue and Decimal.MinValue/MaxValue as "unset". Two methods return plain balances per
' item, and two value the balance on a date with a pricing policy, with the catch blocks reporting
' the exception text and leaving Nothing as the result.
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine

Partial Public Class ReportsDB

#Region "Inventory Reports"

    ''' <summary>
    ''' Returns one row per item with qty as the summed balance, plus store, branch and c1/c2
    ''' columns when the matching Seperate flags are set, and qty2 when dual quantities are on. A
    ''' filter left at its default adds nothing to the SQL. Called with no arguments, it lists every
    ''' item of status other than 0 and itemtype other than 2 with a non-zero balance across all
    ''' stores.
    ''' </summary>
    Public Shared Function GetInventoryReport(
                            Optional ByVal TillDate As Integer = Integer.MaxValue, Optional ByVal Store As Integer = 0,
                            Optional ByVal MainGroup As Integer = 0, Optional ByVal SubGroup As Integer = 0, Optional ByVal Group3 As Integer = 0,
                            Optional ByVal Group4 As Integer = 0, Optional ByVal TreeGroup As Integer = 0, Optional ByVal ShowStockMoreThan As Decimal = Decimal.MinValue,
                            Optional ByVal ShowStockLessThan As Decimal = Decimal.MaxValue, Optional ByVal Supplier As Integer = 0, Optional ByVal Branch As Integer = 0,
                            Optional ByVal GetSeperate_Inventory_Record_For_Each_Store_ As Boolean = False, Optional ByVal SelectedItemCodes_ As List(Of Integer) = Nothing,
                            Optional ByVal AllowDualQty_ As Boolean = False, Optional ByVal GetSeperate_Inventory_Record_For_Each_Branch_ As Boolean = False,
                            Optional ByVal GetSeperate_InventoryRecord_ForEachC1C2_ As Boolean = False, Optional ByVal SpecificBatchNo_ As String = "",
                            Optional ByVal ShowActiveItems_ As Boolean = True, Optional ByVal ShowInActiveItems_ As Boolean = False) As DataTable

        Dim mytable As New DataTable("d")
        Try
            Using myconnection As SqlConnection = New SqlConnection(GetConStr)

#Region "Dynamic SQL_Command Compilation"

                Dim Cmd As SqlCommand
                Dim groupbycmd As String
                ' havingtext filters the grouped totals, not single movements, so the stock limits
                ' apply to each row's summed balance.
                Dim havingtext As String = ""

                If ShowStockMoreThan <> Decimal.MinValue Then
                    havingtext += "sum(im.qtyin-im.qtyout)>@morethan"
                End If
                ' The two limits are joined with OR, so a row passes when it meets either one:
                ' with more-than 10 and less-than 0, balances 15 and -3 are kept and 5 is dropped.
                If ShowStockLessThan <> Decimal.MaxValue Then
                    If havingtext.Length > 0 Then
                        havingtext += " or "
                    End If
                    havingtext += "sum(im.qtyin-im.qtyout)<@lessthan"
                End If
                ' With neither limit given, zero balances are dropped, so items whose ins and outs
                ' cancel out do not appear.
                If havingtext.Length = 0 Then
                    havingtext = "sum(im.qtyin-im.qtyout)<>0"
                End If

                Dim WorkingWithDualQty As Boolean = False

                ' A True argument forces the qty2 column. False does not turn it off but falls
                ' back to the allowdualqty setting, checked on the server under the web
                ' environment and through CheckKey otherwise.
                If AllowDualQty_ Then
                    WorkingWithDualQty = AllowDualQty_
                Else
                    If WebAccess.Working_Under_WebEnvironment Then
                        WorkingWithDualQty = SoftexSetupCode.CheckSoftexSetupKeyExistanceOnServer("allowdualqty")
                    Else
                        WorkingWithDualQty = SoftexSetupCode.CheckKey("allowdualqty")
                    End If
                End If

                ' Every condition starts with " and " because the SQL text ends in "where 1=1", so
                ' any subset of filters can be appended without tracking which came first. Items
                ' of itemtype 2 are always excluded.
                Dim wherepart As New StringBuilder(" and i.itemtype<>")

                With wherepart
                    .Append(2)
                    ' The two status switches remove statuses rather than add them. The defaults
                    ' (active on, inactive off) exclude only status 0. Turning both off excludes
                    ' statuses 1 and 0 together, leaving only items with any other status.
                    If ShowActiveItems_ = False Then
                        .Append(" and i.status<>1")
                    End If
                    If ShowInActiveItems_ = False Then
                        .Append(" and i.status<>0")
                    End If
                    ' TillDate is sent as an int parameter and compared with im.movedate, so it
                    ' must use the same integer date form the movements are stored with.
                    If TillDate <> Integer.MaxValue Then
                        wherepart.Append(" and im.movedate<=@tilldate")
                    End If
                    If Store <> 0 Then
                        .Append(" and im.store=@store")
                    End If
                    If MainGroup <> 0 Then
                        .Append(" and i.maingroup=@maingroup")
                    End If
                    If SubGroup <> 0 Then
                        .Append(" and i.subgroup=@subgroup")
                    End If
                    If Group3 <> 0 Then
                        .Append(" and i.group3=@group3")
                    End If
                    If Group4 <> 0 Then
                        .Append(" and i.group4=@group4")
                    End If
                    If Supplier <> 0 Then
                        .Append(" and i.supplier=@supplier")
                    End If
                    If Branch <> 0 Then
                        ' Branch membership is read from the stores table, so a movement counts
                        ' for the branch only if its store's row names that branch.
                        .Append(" and im.store in (select serial from stores where branch=@branch)")
                    End If
                    ' Matches the chosen tree group and every group whose treetext begins with its
                    ' treetext, which is the whole subtree. @treetext itself is set by the declare
                    ' statement put in front of the select below.
                    If TreeGroup <> 0 Then
                        .Append(" and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')")
                    End If
                    ' Item codes are written into the SQL text instead of being passed as
                    ' parameters; passing Nothing skips this filter.
                    If Not IsNothing(SelectedItemCodes_) Then
                        .Append(" and i.serial in (" & GetSqlStringFromListOfObjects(SelectedItemCodes_) & ")")
                    End If
                    ' A batch number made only of spaces counts as none, but a non-blank value is
                    ' sent as given, without trimming.
                    If SpecificBatchNo_.Trim.Length > 0 Then
                        .Append(" and im.batchno=@batchno")
                    End If
                End With

                ' The group-by list must hold each non-aggregated column the select adds, so each
                ' Seperate flag appears in both places. Setting the store flag gives one row per
                ' item and store; for example, item 7 moved in stores 1 and 2 yields two rows.
                groupbycmd = "im.itemcode" & IIf(GetSeperate_Inventory_Record_For_Each_Store_, ",im.store", "") _
                                      & IIf(GetSeperate_Inventory_Record_For_Each_Branch_, ",s.branch", "") _
                                      & IIf(GetSeperate_InventoryRecord_ForEachC1C2_, ",im.c1,im.c2", "")

                ' The tree-group declare goes at the front of the same batch so @treetext has its
                ' value before the select reads it. The inner join to stores supplies s.branch and
                ' also drops movements whose store has no stores row.
                Cmd = New SqlCommand("" _
                                  & IIf(TreeGroup > 0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;", "") _
                                  & "select im.itemcode,sum(im.qtyin-im.qtyout) as qty" _
                                  & IIf(GetSeperate_Inventory_Record_For_Each_Store_, ",im.store", "") _
                                  & IIf(GetSeperate_InventoryRecord_ForEachC1C2_, ",im.c1,im.c2", "") _
                                  & IIf(GetSeperate_Inventory_Record_For_Each_Branch_, ",s.branch", "") _
                                  & IIf(WorkingWithDualQty, ",sum(im.qty2in-im.qty2out) as qty2", "") _
                                  & " from (itemmoves as im inner join items as i on i.serial=im.itemcode) inner join stores s on s.serial=im.store where 1=1 " _
                                  & (wherepart.ToString) _
                                  & " group by " & groupbycmd _
                                  & " having " & havingtext, myconnection)

#End Region

                ' Each parameter guard below must stay in step with the guard that added its
                ' placeholder above, because a placeholder with no parameter makes SQL Server
                ' reject the batch for an undeclared variable.
                Using Cmd
                    ' The SqlCommand default timeout is 30 seconds, so this allows 900 seconds for
                    ' aggregating all movements.
                    Cmd.CommandTimeout = Cmd.CommandTimeout * 30

                    With Cmd.Parameters
                        If TillDate <> Integer.MaxValue Then
                            .AddWithValue("@tilldate", TillDate)
                        End If
                        If Store <> 0 Then
                            .AddWithValue("@store", Store)
                        End If
                        If MainGroup <> 0 Then
                            .AddWithValue("@maingroup", MainGroup)
                        End If
                        If SubGroup <> 0 Then
                            .AddWithValue("@subgroup", SubGroup)
                        End If
                        If Group3 <> 0 Then
                            .AddWithValue("@group3", Group3)
                        End If
                        If Group4 <> 0 Then
                            .AddWithValue("@group4", Group4)
                        End If
                        If ShowStockMoreThan <> Decimal.MinValue Then
                            .AddWithValue("@morethan", ShowStockMoreThan)
                        End If
                        If ShowStockLessThan <> Decimal.MaxValue Then
                            .AddWithValue("@lessthan", ShowStockLessThan)
                        End If
                        If Supplier <> 0 Then
                            .AddWithValue("@supplier", Supplier)
                        End If
                        If Branch <> 0 Then
                            .AddWithValue("@branch", Branch)
                        End If
                        If TreeGroup <> 0 Then
                            .AddWithValue("@treegroup", TreeGroup)
                        End If
                        If SpecificBatchNo_.Trim.Length > 0 Then
                            .AddWithValue("@batchno", SpecificBatchNo_)
                        End If
                    End With

                    Using myadapter As New SqlDataAdapter(Cmd)
                        myadapter.Fill(mytable)
                    End Using
                End Using
            End Using
            ' Marks the filled rows as unchanged so the caller starts with no pending edits.
            mytable.AcceptChanges()
        Catch ex As Exception
            ' The table is set to Nothing after ThrowError so that, if ThrowError returns, callers
            ' get Nothing instead of a partly filled table.
            ThrowError(ex.ToString)
            mytable = Nothing
        End Try

        Return mytable
    End Function

    ''' <summary>
    ''' Values stock per batch on OnDate. Rows hold batchno, the balance up to that date, and a
    ''' price: the batch average from dbo.GetBatchAVGBPrice under AVGPrice, and 0 under every other
    ''' policy. Only status 1 items not of itemtype 2 are counted. On failure the error is logged
    ''' with the method name and Nothing is returned.
    ''' </summary>
    Public Shared Function GetInventoryBatchesEvalReportOnDate(ByVal Store As Integer, ByVal OnDate As Integer, ByVal PricePolicy As SystemEnums.EnumStockPricingPolicy, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal Group3 As Integer, ByVal Group4 As Integer, ByVal Supplier As Integer, ByVal TreeGroup As Integer, ByVal Branch As Integer) As DataTable
        Using myconnection As SqlConnection = New SqlConnection(GetConStr)
            Dim mytable As New DataTable("d")
            Try

                Dim cmd As SqlCommand
                Dim pricepart As String = ""
                Dim groupbycmd As String = ""
                Dim wherepart As String = ""

                Select Case PricePolicy
                    Case SystemEnums.EnumStockPricingPolicy.AVGPrice
                        pricepart = "dbo.GetBatchAVGBPrice(im.batchno,@movedate,@store)"
                    Case Else
                        pricepart = "0"
                End Select

                ' Id filters here apply only to positive values; zero or a negative value leaves
                ' them out.
                If Store > 0 Then
                    wherepart &= "and im.store=@store"
                End If

                If Branch > 0 Then
                    wherepart &= " and im.store in (Select serial from stores where status=1 and branch=@branch)"
                End If

                If MainGroup > 0 Then
                    wherepart &= " and i.maingroup=@maingroup"
                End If

                If SubGroup > 0 Then
                    wherepart &= " and i.subgroup=@subgroup"
                End If

                If Group3 > 0 Then
                    wherepart &= " and i.group3=@group3"
                End If

                If Group4 > 0 Then
                    wherepart &= " and i.group4=@group4"
                End If

                If Supplier > 0 Then
                    wherepart &= " and i.supplier=@supplier"
                End If

                ' The where clause always limits movements to those up to @movedate, which is why
                ' @movedate is added below without a guard.
                cmd = New SqlCommand("" _
                                     & IIf(TreeGroup > 0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;", "") _
                                     & "Select im.batchno,sum(im.qtyin-im.qtyout) as qty," _
                                     & pricepart _
                                     & " as price from itemmoves im inner join items i on i.serial=im.itemcode where i.itemtype<>2 and i.status=1 and im.movedate<=@movedate " _
                                     & wherepart _
                                     & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") _
                                     & " group by im.batchno" _
                                     & groupbycmd _
                                     & " having sum(im.qtyin-im.qtyout)<>0", myconnection)

                With cmd.Parameters
                    ' @store is always supplied, as DBNull when Store is 0, because the AVGPrice
                    ' expression refers to @store even when no store filter is in the text.
                    If Store = 0 Then
                        .AddWithValue("@store", DBNull.Value)
                    Else
                        .AddWithValue("@store", Store)
                    End If

                    If Branch > 0 Then
                        .AddWithValue("@branch", Branch)
                    End If
                    If MainGroup > 0 Then
                        .AddWithValue("@maingroup", MainGroup)
                    End If

                    If SubGroup > 0 Then
                        .AddWithValue("@subgroup", SubGroup)
                    End If

                    If Group3 > 0 Then
                        .AddWithValue("@group3", Group3)
                    End If

                    If Group4 > 0 Then
                        .AddWithValue("@group4", Group4)
                    End If

                    If Supplier > 0 Then
                        .AddWithValue("@supplier", Supplier)
                    End If

                    If TreeGroup > 0 Then
                        .AddWithValue("@treegroup", TreeGroup)
                    End If

                    .AddWithValue("@movedate", OnDate)
                End With

                ' Ten times the 30-second default gives 300 seconds.
                cmd.CommandTimeout = cmd.CommandTimeout * 10
                Using myadapter As New SqlDataAdapter(cmd)
                    myadapter.Fill(mytable)
                End Using

            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ ReportsDB.GetInventoryBatchesEvalReportOnDate")
                mytable = Nothing
            End Try

            Return mytable
        End Using
    End Function


    ''' <summary>
    ''' Returns item balances split by the c1 and c2 columns of the movements, as itemcode, c1, c2
    ''' and b, plus b2 when the allowdualqty setting is on. Unlike GetInventoryReport, it always
    ''' limits to status 1 items and has no argument to force dual quantities. On failure the error
    ''' is logged and execution reaches End Function, so the result is Nothing.
    ''' </summary>
    Public Shared Function GetInventoryReport_C1C2(Optional ByVal TillDate As Integer = Integer.MaxValue, Optional ByVal Store As Integer = 0, Optional ByVal MainGroup As Integer = 0, Optional ByVal SubGroup As Integer = 0, Optional ByVal Group3 As Integer = 0, Optional ByVal Group4 As Integer = 0, Optional ByVal TreeGroup As Integer = 0, Optional ByVal Supplier As Integer = 0, Optional ByVal Branch As Integer = 0, Optional ByVal ShowStockMoreThan As Decimal = Decimal.MinValue, _
                                      Optional ByVal ShowStockLessThan As Decimal = Decimal.MaxValue) As DataTable
        Using myconnection As SqlConnection = New SqlConnection(GetConStr)
            Try

                ' The select list is started first and grows as settings are read, so the b2
                ' column has to be appended before the from clause.
                Dim cmdtext As New StringBuilder("select i.serial as itemcode,im.c1,im.c2,isnull(SUM(qtyin-qtyout),0) as b")
                With cmdtext
                    Dim havingtext As String = ""

                    ' Same rule as in GetInventoryReport: a balance passes when it meets either
                    ' limit, and with no limits only non-zero balances are kept.
                    If ShowStockMoreThan <> Decimal.MinValue Then
                        havingtext += "sum(im.qtyin-im.qtyout)>@morethan"
                    End If
                    If ShowStockLessThan <> Decimal.MaxValue Then
                        If havingtext.Length > 0 Then
                            havingtext += " or "
                        End If
                        havingtext += "sum(im.qtyin-im.qtyout)<@lessthan"
                    End If
                    If havingtext.Length = 0 Then
                        havingtext = "sum(im.qtyin-im.qtyout)<>0"
                    End If

                    ' Only the setting decides here whether the b2 column is added.
                    Dim WorkingWithDualQty As Boolean = False
                    If WebAccess.Working_Under_WebEnvironment Then
                        WorkingWithDualQty = SoftexSetupCode.CheckSoftexSetupKeyExistanceOnServer("allowdualqty")
                    Else
                        WorkingWithDualQty = SoftexSetupCode.CheckKey("allowdualqty")
                    End If

                    If WorkingWithDualQty Then
                        .Append(",isnull(SUM(qty2in-qty2out),0) as b2")
                    End If

                    .Append(" from itemmoves im inner join items i on i.serial=im.itemcode")
                    .Append(" where i.status=").Append(1)
                    .Append(" and i.itemtype<>").Append(2)

                    If TillDate <> Integer.MaxValue Then
                        cmdtext.Append(" and im.movedate<=@tilldate")
                    End If
                    If Store <> 0 Then
                        .Append(" and im.store=@store")
                    End If
                    If MainGroup <> 0 Then
                        .Append(" and i.maingroup=@maingroup")
                    End If
                    If SubGroup <> 0 Then
                        .Append(" and i.subgroup=@subgroup")
                    End If
                    If Group3 <> 0 Then
                        .Append(" and i.group3=@group3")
                    End If
                    If Group4 <> 0 Then
                        .Append(" and i.group4=@group4")
                    End If
                    If Supplier <> 0 Then
                        .Append(" and i.supplier=@supplier")
                    End If
                    If Branch <> 0 Then
                        .Append(" and im.store in (select serial from stores where branch=@branch)")
                    End If
                    If TreeGroup <> 0 Then
                        .Append(" and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')")
                    End If
                    ' Grouping by c1 and c2 along with the item gives one row per combination; an
                    ' item moved under two c1 values yields two rows.
                    .Append(" group by i.serial,im.c1,im.c2")
                    .Append(" having ").Append(havingtext)
                    ' The declare is inserted at position 0 after the rest is built, because
                    ' @treetext must be set before the select that reads it.
                    If TreeGroup <> 0 Then
                        .Insert(0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;")
                    End If
                End With

                Dim mytable As New DataTable("d")
                Using myadapter As New SqlDataAdapter(cmdtext.ToString, myconnection)
                    With myadapter.SelectCommand
                        ' Gives 300 seconds with the 30-second default.
                        .CommandTimeout = .CommandTimeout * 10

                        With .Parameters
                            ' These guards mirror the ones that appended each placeholder; change
                            ' both together.
                            If TillDate <> Integer.MaxValue Then
                                .AddWithValue("@tilldate", TillDate)
                            End If
                            If Store <> 0 Then
                                .AddWithValue("@store", Store)
                            End If
                            If MainGroup <> 0 Then
                                .AddWithValue("@maingroup", MainGroup)
                            End If
                            If SubGroup <> 0 Then
                                .AddWithValue("@subgroup", SubGroup)
                            End If
                            If Group3 <> 0 Then
                                .AddWithValue("@group3", Group3)
                            End If
                            If Group4 <> 0 Then
                                .AddWithValue("@group4", Group4)
                            End If
                            If Supplier <> 0 Then
                                .AddWithValue("@supplier", Supplier)
                            End If
                            If Branch <> 0 Then
                                .AddWithValue("@branch", Branch)
                            End If
                            If TreeGroup <> 0 Then
                                .AddWithValue("@treegroup", TreeGroup)
                            End If
                            If ShowStockMoreThan <> Decimal.MinValue Then
                                .AddWithValue("@morethan", ShowStockMoreThan)
                            End If
                            If ShowStockLessThan <> Decimal.MaxValue Then
                                .AddWithValue("@lessthan", ShowStockLessThan)
                            End If
                        End With
                    End With

                    myadapter.Fill(mytable)
                End Using

                Return mytable
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & ":: MCShared.ReportsDB.GetInventoryReport_C1C2")
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Values each item's balance on OnDate under the chosen pricing policy, returning serial, qty
    ''' and price per item. Only movements in stores with status 1 count, and only status 1 items
    ''' not of itemtype 2. Null prices become 0 before the table is returned. On failure the error
    ''' is logged and Nothing is returned.
    ''' </summary>
    Public Shared Function GetInventoryEvalReportOnDate(ByVal Store As Integer, ByVal OnDate As Integer, ByVal PricePolicy As SystemEnums.EnumStockPricingPolicy, ByVal MainGroup As Integer, ByVal SubGroup As Integer, ByVal Group3 As Integer, ByVal Group4 As Integer, ByVal Supplier As Integer, ByVal TreeGroup As Integer, ByVal Branch As Integer) As DataTable
        Using myconnection As SqlConnection = New SqlConnection(GetConStr)
            Dim mytable As New DataTable("d")
            Try

                Dim cmd As SqlCommand
                Dim pricepart As String = ""
                Dim groupbycmd As String = ""
                Dim wherepart As String = ""

                ' BuyPrice and SellPrice read a plain item column, which SQL requires in the group
                ' by, hence groupbycmd. The other policies give a per-item expression keyed on the
                ' grouped i.serial and leave the group by unchanged.
                Select Case PricePolicy
                    Case SystemEnums.EnumStockPricingPolicy.BuyPrice
                        pricepart = "i.buyprice"
                        groupbycmd = ",i.buyprice"
                    Case SystemEnums.EnumStockPricingPolicy.SellPrice
                        pricepart = "i.sellprice"
                        groupbycmd = ",i.sellprice"
                    Case SystemEnums.EnumStockPricingPolicy.AVGPrice
                        ' The average and FIFO functions take @store, which is DBNull when Store
                        ' is 0, so the all-stores case is left to those database functions.
                        pricepart = "dbo.GetItemAvgBPriceOnDate(@store,i.serial,@movedate)"
                    Case SystemEnums.EnumStockPricingPolicy.LastSellPrice
                        ' The last-price policies take the price of the item's latest movement up
                        ' to @movedate whose document type is in the listed set, across all
                        ' stores, and fall back to 0 when there is none. For example, moves on
                        ' dates 100 at price 5 and 120 at price 6 with OnDate 110 give 5.
                        pricepart = "isnull((select top 1 im2.price from itemmoves im2 inner join documents as d on d.serial=im2.document where im2.itemcode=i.serial and im2.movedate<=@movedate and d.doctype in (" & 4 & "," & 8 & ") order by im2.movedate desc),0)"
                    Case SystemEnums.EnumStockPricingPolicy.LastBuyPrice
                        pricepart = "isnull((select top 1 im2.price from itemmoves im2 inner join documents as d on d.serial=im2.document where im2.itemcode=i.serial and im2.movedate<=@movedate and d.doctype in (" & 2 & "," & 7 & ") order by im2.movedate desc),0)"
                    Case SystemEnums.EnumStockPricingPolicy.LastBuyOrItemsInPrice
                        pricepart = "isnull((select top 1 im2.price from itemmoves im2 inner join documents as d on d.serial=im2.document where im2.itemcode=i.serial and im2.movedate<=@movedate and d.doctype in (" & 2 & "," & 7 & "," & 0 & ") order by im2.movedate desc),0)"
                    Case SystemEnums.EnumStockPricingPolicy.FIFO
                        pricepart = "dbo.getfifoprice(i.serial,@movedate,@store)"
                End Select

                ' Movements in stores whose status is not 1 are always excluded, on top of any
                ' Store or Branch filter.
                wherepart = " and im.store in (select serial from stores where status=" & 1 & ")"
                If Store > 0 Then
                    wherepart &= "and im.store=@store"
                End If

                If Branch > 0 Then
                    wherepart &= " and im.store in (Select serial from stores where status=1 and branch=@branch)"
                End If


                If MainGroup > 0 Then
                    wherepart &= " and i.maingroup=@maingroup"
                End If

                If SubGroup > 0 Then
                    wherepart &= " and i.subgroup=@subgroup"
                End If

                If Group3 > 0 Then
                    wherepart &= " and i.group3=@group3"
                End If

                If Group4 > 0 Then
                    wherepart &= " and i.group4=@group4"
                End If

                If Supplier > 0 Then
                    wherepart &= " and i.supplier=@supplier"
                End If

                cmd = New SqlCommand("" _
                                     & IIf(TreeGroup > 0, "declare @treetext nvarchar(200); select @treetext=treetext from treegroups where serial=@treegroup;", "") _
                                     & "Select i.serial,sum(im.qtyin-im.qtyout) as qty," _
                                     & pricepart _
                                     & " as price from itemmoves im inner join items i on i.serial=im.itemcode where i.itemtype<>2 and i.status=1 and im.movedate<=@movedate " _
                                     & wherepart _
                                     & IIf(TreeGroup <> 0, " and i.treegroup in (select serial from treegroups where treetext like @treetext +'%')", "") _
                                     & " group by i.serial" _
                                     & groupbycmd _
                                     & " having sum(im.qtyin-im.qtyout)<>0", myconnection)

                With cmd.Parameters
                    ' As in the batch report, @store is always supplied, because the AVGPrice and
                    ' FIFO expressions use it even without a store filter.
                    If Store = 0 Then
                        .AddWithValue("@store", DBNull.Value)
                    Else
                        .AddWithValue("@store", Store)
                    End If

                    If Branch > 0 Then
                        .AddWithValue("@branch", Branch)
                    End If
                    If MainGroup > 0 Then
                        .AddWithValue("@maingroup", MainGroup)
                    End If

                    If SubGroup > 0 Then
                        .AddWithValue("@subgroup", SubGroup)
                    End If

                    If Group3 > 0 Then
                        .AddWithValue("@group3", Group3)
                    End If

                    If Group4 > 0 Then
                        .AddWithValue("@group4", Group4)
                    End If

                    If Supplier > 0 Then
                        .AddWithValue("@supplier", Supplier)
                    End If

                    If TreeGroup > 0 Then
                        .AddWithValue("@treegroup", TreeGroup)
                    End If

                    .AddWithValue("@movedate", OnDate)
                End With

                cmd.CommandTimeout = cmd.CommandTimeout * 10
                Using myadapter As New SqlDataAdapter(cmd)
                    myadapter.Fill(mytable)
                    ' Database functions can return null prices, so each one is set to 0 to let
                    ' callers use price without null checks. AcceptChanges then keeps those edits
                    ' from showing as pending changes.
                    For Each r As DataRow In mytable.Rows
                        If IsDBNull(r("price")) Then
                            r("price") = 0
                        End If
                    Next
                    mytable.AcceptChanges()
                End Using

            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                mytable = Nothing
            End Try

            Return mytable
        End Using
    End Function

#End Region
End Class
