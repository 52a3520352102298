' Builds cost-analysis tables for one LC, identified by the serial passed to the constructor. It
' merges final-invoice lines and container lines into a per-item totals view, and loads the LC's
' expense moves. Those moves are spread per item and expense type into "dcol" columns of breakdown
' tables, and a pricing sheet then derives each item's net and unit cost from them. Most results
' are cached in private fields on first read and reused until a setter or the save method replaces
' them. Reading FinalPricingSheet therefore pulls the whole chain: totals view, expense summary,
' breakdown tables, stored detail rows.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Windows.Forms
Imports SoftexEngine
Public Class IMLC_DataProcessor
    ''' <summary>
    ''' Connection string and database name handed to every DAO this class creates.
    ''' </summary>
    Private ConnStr As String
    Private DBName As String

    Private DAO_EXPMoves As IMExpMoves_DAO
    Private DAO_LC As IMLCs_DAO
    ''' <summary>
    ''' Serial of the LC that every query here filters on; it is set only in the constructor.
    ''' </summary>
    Private LCSerial As Integer

#Region "Offline Staff"
    ''' <summary>
    ''' Lookup caches. Nothing means the matching Get property loads the table from
    ''' OfflineStorageModule on its first read.
    ''' </summary>
    Private TBlITems As DataTable = Nothing
    Private TblItemPacks As DataTable = Nothing
    Private TblImEtypes As DataTable = Nothing

#End Region
    ''' <summary>
    ''' Caches passed in go through the property setters so the getters skip loading. No data is
    ''' queried here; every load is deferred until a property is read.
    ''' </summary>
    Sub New(_ConnStr As String, _LC As Integer, _DBName As String, Optional _ItemsCache As DataTable = Nothing, Optional _ItemsPacksCache As DataTable = Nothing, Optional _ImEtypesCache As DataTable = Nothing)
        ConnStr = _ConnStr
        DBName = _DBName
        LCSerial = _LC
        If Not IsNothing(_ItemsCache) Then
            Me.GetItems = _ItemsCache
        End If
        If Not IsNothing(_ItemsPacksCache) Then
            Me.GetItemsPacks = _ItemsPacksCache
        End If
        If Not IsNothing(_ImEtypesCache) Then
            Me.GetImEtypes = _ImEtypesCache
        End If

        DAO_EXPMoves = New IMExpMoves_DAO(ConnStr, DBName)
        DAO_LC = New IMLCs_DAO(ConnStr, DBName)


    End Sub


#Region "IMLC Total Items DataView"
    ''' <summary>
    ''' Item master table used to resolve name, code and partno from an item serial.
    ''' </summary>
    Public Property GetItems As DataTable
        Get
            If IsNothing(TBlITems) Then
                TBlITems = OfflineStorageModule.GetItemsTbl("", "", False, False)
            End If
            Return TBlITems
        End Get
        Set(ByVal value As DataTable)
            TBlITems = value
        End Set
    End Property


    Public Property GetItemsPacks As DataTable
        Get
            ' Pack lookup table; AddItemToTotalItemsTBL reads its "name" column as the unit label
            ' for a packcode.
            If IsNothing(TblItemPacks) Then
                TblItemPacks = OfflineStorageModule.GetItemsPacksTbl()
            End If
            Return TblItemPacks
        End Get
        Set(ByVal value As DataTable)
            TblItemPacks = value
        End Set
    End Property


    Public Property GetImEtypes As DataTable
        Get
            If IsNothing(TblImEtypes) Then
                ' Expense-type entities; used to turn imetype numbers into display names.
                TblImEtypes = OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.Import_Etypes, False)

            End If
            Return TblImEtypes
        End Get
        Set(ByVal value As DataTable)
            TblImEtypes = value
        End Set
    End Property

    ''' <summary>
    ''' Backing table for LCTotalItems_DataView. It is built once and never rebuilt here, so later
    ''' changes to invoice or container data are not seen by this instance.
    ''' </summary>
    Private ObjLCTotalItems_DataTable As DataTable
    ''' <summary>
    ''' One row per itemcode. Invoice lines supply invoiceQty and price, and container lines supply
    ''' containerQty, volume and weight. Invoice lines are merged first, so a row's packsize and
    ''' price come from the item's first invoice line. An item with only container lines keeps price
    ''' 0.
    ''' </summary>
    Public ReadOnly Property LCTotalItems_DataView As DataView
        Get
            If IsNothing(ObjLCTotalItems_DataTable) Then
                ObjLCTotalItems_DataTable = New DataTable("d")
                With ObjLCTotalItems_DataTable.Columns
                    .Add("itemcode", GetType(Integer))
                    .Add("invoiceQty", GetType(Decimal)).DefaultValue = 0
                    .Add("containerQty", GetType(Decimal)).DefaultValue = 0
                    .Add("name", GetType(String))
                    .Add("code", GetType(String))
                    .Add("packsize", GetType(Decimal)).DefaultValue = 1
                    .Add("packcode", GetType(Integer)).DefaultValue = 0
                    .Add("unit", GetType(String)).DefaultValue = ""
                    .Add("Price", GetType(Decimal)).DefaultValue = 0
                    ' Expression column, so the DataTable recalculates it whenever invoiceQty or
                    ' price changes.
                    .Add("total", GetType(Decimal), "invoiceQty * price")
                    .Add("volume", GetType(Decimal)).DefaultValue = 0
                    .Add("weight", GetType(Decimal)).DefaultValue = 0
                    .Add("partno", GetType(String)).DefaultValue = ""
                End With
                For Each _Data_Row_ As DataRow In GetFinalInvoiceItems().Rows
                    AddItemToTotalItemsTBL(ObjLCTotalItems_DataTable,
                                        _Data_Row_("itemcode"), _Data_Row_("qty"), 0, _Data_Row_("packsize"), _Data_Row_("packcode"), _Data_Row_("price"), 0, 0)
                Next

                For Each _Data_Row_ As DataRow In GetLcContainerItems.Rows
                    ' Volume and weight become line totals by multiplying the per-unit values by
                    ' qty. Here qty is the pack count after GetLcContainerItems has already
                    ' divided it by packsize.
                    AddItemToTotalItemsTBL(ObjLCTotalItems_DataTable,
                                        _Data_Row_("itemcode"), 0, _Data_Row_("qty"), _Data_Row_("packsize"), _Data_Row_("packcode"), 0, (_Data_Row_("volume") * _Data_Row_("qty")), (_Data_Row_("weight") * _Data_Row_("qty")))
                Next
                ' The name sort fixes the row order used when breakdown tables are built from this
                ' view.
                ObjLCTotalItems_DataTable.DefaultView.Sort = "name"

            End If

            Return ObjLCTotalItems_DataTable.DefaultView
        End Get
    End Property

    ''' <summary>
    ''' Sums invoiceQty as stored, each in its own row's pack unit. The empty check avoids Compute
    ''' returning DBNull on no rows.
    ''' </summary>
    Public ReadOnly Property GetLCItems_Totalqty As Decimal
        Get
            If LCTotalItems_DataView.Count = 0 Then
                Return 0
            End If
            Return LCTotalItems_DataView.Table.Compute("sum(invoiceQty)", "")
        End Get
    End Property

    ''' <summary>
    ''' Adds invoiceqty × price row by row, giving the same figure as summing the total column.
    ''' </summary>
    Public ReadOnly Property GetLCItems_TotalValue As Decimal
        Get
            If LCTotalItems_DataView.Count = 0 Then
                Return 0
            End If
            Dim total_ As Decimal
            For Each _DataRowView As DataRowView In LCTotalItems_DataView
                total_ += _DataRowView("invoiceqty") * _DataRowView("price")
            Next
            Return total_
        End Get
    End Property

    ''' <summary>
    ''' Merges one source line into TBLData, keyed by itemcode. The first line for an item creates
    ''' the row and fixes its packsize, packcode and unit. Later lines are rescaled to that
    ''' packsize. Example: a row with packsize 12 receiving 24 packs of 6 gains 24 × 6 / 12 = 12.
    ''' </summary>
    Private Sub AddItemToTotalItemsTBL(TBLData As DataTable, _ItemCode As Integer, _InvoiceQty As Decimal, _ContainerQty As Decimal, _PackSize As Decimal, _PackCode As Integer, _price As Decimal, _totalvolume As Decimal, _totalWeight As Decimal)

        Dim NewRow_ As Boolean = False
        ' A pack size of 0 means the quantity is already in single pieces.
        If _PackSize = 0 Then _PackSize = 1
        Dim Row_ As DataRow
        ' itemcode is an Integer, so the filter needs no quoting.
        Dim Rows_ As DataRow() = TBLData.Select("itemcode=" & _ItemCode)
        With Rows_
            If .Length > 0 Then
                Row_ = Rows_(0)
            Else
                Row_ = TBLData.NewRow
                NewRow_ = True
            End If
        End With

        With Row_
            If NewRow_ Then
                .Item("itemcode") = _ItemCode
                .Item("name") = GetDataBySerial(_ItemCode, GetItems, "name")
                .Item("code") = GetDataBySerial(_ItemCode, GetItems, "code")
                .Item("partno") = GetDataBySerial(_ItemCode, GetItems, "partno")
                .Item("price") = _price
                .Item("invoiceqty") = _InvoiceQty
                .Item("containerqty") = _ContainerQty
                ' Packcode 0 is stored as single pieces with packsize 1, whatever pack size was
                ' passed in.
                If _PackCode = 0 Then
                    .Item("packcode") = 0
                    ' Fixed unit label written for loose-piece rows.
                    .Item("unit") = "قطعة"
                    .Item("packsize") = 1
                Else
                    .Item("packcode") = _PackCode
                    .Item("unit") = GetDataBySerial(_PackCode, GetItemsPacks, "name")
                    .Item("packsize") = _PackSize
                End If
            Else
                ' A row created with packcode 0 has packsize 1, so a later line of 2 packs of 12
                ' adds 2 × 12 / 1 = 24 pieces.
                If .Item("packsize") = _PackSize Then
                    .Item("invoiceqty") += _InvoiceQty
                    .Item("containerqty") += _ContainerQty
                Else
                    .Item("containerqty") += _ContainerQty * _PackSize / .Item("packsize")
                    .Item("invoiceqty") += _InvoiceQty * _PackSize / .Item("packsize")
                End If

            End If
            ' Volume and weight are already line totals, so they are added without pack
            ' conversion.
            .Item("volume") += _totalvolume
            .Item("weight") += _totalWeight
        End With


        ' The row is added only after all fields are set, so the next Select for this itemcode
        ' finds it complete.
        If NewRow_ Then
            TBLData.Rows.Add(Row_)
        End If

    End Sub


    ''' <summary>
    ''' Converts invoice lines from pieces to packs. Example: qty 120 at price 2.5 with packsize 12
    ''' becomes 10 packs at 30, and the line value stays 300. Rows with packsize 0 or 1 are left
    ''' unchanged.
    ''' </summary>
    Private Function GetFinalInvoiceItems() As DataTable

        Dim ObjTbl_ As DataTable = IMLCs_DAO.GetFinalPurchaseInvoice_ItemsDataTable(LCSerial, False)

        For Each Data_row As DataRow In ObjTbl_.Rows
            If Data_row.Item("packsize") <> 1 AndAlso Data_row.Item("packsize") <> 0 Then
                Data_row.Item("qty") = Data_row.Item("qty") / Data_row.Item("packsize")
                Data_row.Item("price") = Data_row.Item("price") * Data_row.Item("packsize")

            End If
        Next
        ' Clears the Modified state of the rewritten rows so the table reads as unchanged data.
        ObjTbl_.AcceptChanges()
        Return ObjTbl_
    End Function

    ''' <summary>
    ''' Same piece-to-pack conversion as GetFinalInvoiceItems, but only qty is rescaled; price is
    ''' not touched here.
    ''' </summary>
    Private Function GetLcContainerItems() As DataTable


        Dim ObjTbl_ As DataTable = IMLCs_DAO.GetLcContainerItems_ItemsDataTable(LCSerial)

        For Each Data_row As DataRow In ObjTbl_.Rows
            If Data_row.Item("packsize") <> 1 AndAlso Data_row.Item("packsize") <> 0 Then
                Data_row.Item("qty") = Data_row.Item("qty") / Data_row.Item("packsize")
            End If
        Next
        ObjTbl_.AcceptChanges()
        Return ObjTbl_
    End Function
#End Region


    ''' <summary>
    ''' LC header loaded once through DAO_LC. Serial and Coinrate are read from it.
    ''' </summary>
    Private ObjLCBasicData As IMLCs_DAO.IMLCInfo
    Public ReadOnly Property LCBasicData As IMLCs_DAO.IMLCInfo
        Get

            If IsNothing(ObjLCBasicData) Then
                ObjLCBasicData = DAO_LC.LoadItem(LCSerial, True)
            End If
            Return ObjLCBasicData
        End Get
    End Property

    ''' <summary>
    ''' Default property, so processor(category) returns that category's moves sorted by movedate.
    ''' Each call builds a new table from the cached all-moves table.
    ''' </summary>
    Default Public ReadOnly Property ImExpMovesDetails_DataTable(ByVal _IMExpCategory As IMExpMoves_DAO.EnumIMExpMoves_Category) As DataTable
        Get
            Using ObjView_ = New DataView(GetImExpMovesAllDetails_DataTable(False))

                ' The enum value is concatenated as its number, matching the numeric
                ' IMExpClassType column.
                ObjView_.RowFilter = "IMExpClassType=" & _IMExpCategory
                ObjView_.Sort = "movedate"
                Return ObjView_.ToTable
            End Using

        End Get
    End Property
    Private ObjIMExpMoves As DataTable = Nothing
    ''' <summary>
    ''' Loads every expense move of the LC once, adds display columns and normalizes amounts.
    ''' LoadFromDB_ = True forces a reload; the only caller here passes False.
    ''' </summary>
    Private Function GetImExpMovesAllDetails_DataTable(Optional LoadFromDB_ As Boolean = False) As DataTable

        If IsNothing(ObjIMExpMoves) Or LoadFromDB_ Then
            ObjIMExpMoves = ReportsDB.GetLC_DetailedExpensesReport(LCBasicData.Serial,
                                                                   IMExpMoves_DAO.EnumIMExpMoves_Category.Show_All_NoFilter, 0)
            With ObjIMExpMoves.Columns
                .Add("movedatestr", GetType(Date))
                .Add("coinname", GetType(String))
                .Add("imetypename", GetType(String))
                ' localamount is amount × coinrate. Because amount is divided by coinrate below
                ' when the rate is neither 0 nor 1, an amount of 500 at rate 5 becomes 100, with
                ' localamount 500.
                .Add("localamount", GetType(Decimal), "amount * coinrate")
            End With
            For Each Data_Row_ As DataRow In ObjIMExpMoves.Rows
                ' The short-date text is stored back into a Date-typed column.
                Data_Row_.Item("movedatestr") = getdate(Data_Row_("movedate")).ToShortDateString
                Data_Row_.Item("coinname") = GetCoinName(Data_Row_.Item("coin"))
                If Data_Row_.Item("coinrate") <> 1 AndAlso Data_Row_.Item("coinrate") <> 0 Then
                    Data_Row_.Item("amount") /= Data_Row_.Item("coinrate")
                End If
                ' Resolves the imetype number to its name through the GetImEtypes cache.
                Data_Row_.Item("imetypename") = GetDataBySerial(Data_Row_.Item("imetype"), GetImEtypes, "name")
            Next
            ' Clears the Modified state left by the edits above.
            ObjIMExpMoves.AcceptChanges()
            ObjIMExpMoves.DefaultView.Sort = "movedate"
        End If

        Return ObjIMExpMoves
    End Function
#Region "Import ExpMoves Grouped Data"

    ''' <summary>
    ''' Use This Function to get the LC MOves Summary grouped by ImEtype
    ''' </summary>
    ''' <param name="_imExpClassType"></param>
    Public ReadOnly Property GetExpMovesSummary_DataTable(ByVal _imExpClassType As IMExpMoves_DAO.EnumIMExpMoves_Category) As DataTable
        Get
            ' One row per imetype of the category, holding the sum of localamount. Types whose sum
            ' is 0 are dropped, so no dcol column is created for them in breakdown tables.
            Dim ObjTbl_ As New DataTable("t")
            With ObjTbl_.Columns
                .Add("name", GetType(String))
                .Add("amount", GetType(Decimal)).DefaultValue = 0
                .Add("imetype", GetType(Integer))
            End With

            Dim Tbl As DataTable = ImExpMovesDetails_DataTable(_imExpClassType)
            Dim _value_ As Decimal

            ' The first column of each row from GetUniqueTable is used as the imetype value.
            For Each _data_row As DataRow In GetUniqueTable(Tbl, "imetype").Rows
                ' Sums local amounts for this imetype inside the category-filtered table.
                _value_ = Val(Tbl.Compute("sum(localamount)", "imetype=" & _data_row(0)))
                If _value_ <> 0 Then
                    ObjTbl_.Rows.Add(GetDataBySerial(_data_row(0), GetImEtypes, "name"), _value_, _data_row(0))
                End If

                ObjTbl_.AcceptChanges()
                ObjTbl_.DefaultView.Sort = "name"

            Next


            Return ObjTbl_
        End Get
    End Property
#End Region


#Region "FINALPRICING SHEET"
    ''' <summary>
    ''' Returns Nothing when the LC coin rate is not positive, when there are no items, or on any
    ''' exception, which is logged. Otherwise it builds the basic sheet, adds totalcustoms, adds one
    ''' dcol column per LC expense type, then adds netcost and unitcost.
    ''' </summary>
    Public ReadOnly Property FinalPricingSheet() As DataTable
        Get
            Try
                If LCBasicData.Coinrate > 0 And LCTotalItems_DataView.Table.Rows.Count > 0 Then
                    Dim TblPricinSheet As DataTable = BuildFinalPricingSheet_Basic_DataTable(LCBasicData.Coinrate, LCTotalItems_DataView.Table)
                    ' Customs shares are collapsed into one column, while LC expenses keep one
                    ' column per type.
                    AppendTotalCustomsColumn_OnFinalPricingSheet(TblPricinSheet)
                    AppendIMExpensesColumns_OnFinalPricingSheet(TblPricinSheet)
                    ' Example: with dcol3 and dcol7 present the expression is
                    ' "totalcost+totalcustoms+dcol3+dcol7". It is built after the dcol columns are
                    ' added because an expression naming a missing column fails.
                    Dim _StrBuilder As New System.Text.StringBuilder("totalcost+totalcustoms")
                    With _StrBuilder
                        For Each Col_ As DataColumn In TblPricinSheet.Columns
                            If Col_.ColumnName.StartsWith("dcol") Then
                                .Append("+").Append(Col_.ColumnName)
                            End If
                        Next
                        TblPricinSheet.Columns.Add("netcost", GetType(Decimal), .ToString)
                    End With

                    ' unitcost is a plain column filled once, so it does not follow later changes
                    ' to netcost. Example: netcost 3000 and qty 10 give 300.
                    TblPricinSheet.Columns.Add("unitcost", GetType(Decimal)).DefaultValue = 0
                    For Each _Data_Row_ As DataRow In TblPricinSheet.Rows
                        ' A qty of 0 or less sets unitcost to 0 instead of dividing.
                        If _Data_Row_.Item("qty") > 0 Then
                            _Data_Row_.Item("unitcost") = _Data_Row_.Item("netcost") / _Data_Row_.Item("qty")
                        Else
                            _Data_Row_.Item("unitcost") = 0
                        End If

                    Next
                    ' Clears the Modified state of the unitcost writes before the sheet is
                    ' returned.
                    TblPricinSheet.AcceptChanges()
                    Return TblPricinSheet
                Else
                    Return Nothing
                End If

            Catch ex As Exception
                Dim Err_ = ex.ToString & " :: @FrmLCPricingSheet.BuildFinalPRicingSheet."
                LogError(Err_)
                Return Nothing
            End Try
        End Get
    End Property

    ''' <summary>
    ''' Copies each LC_Expenses dcol column into the sheet under the same name so the netcost
    ''' expression includes it. Items absent from the breakdown get 0 from GetItemExpenseShare.
    ''' </summary>
    Private Sub AppendIMExpensesColumns_OnFinalPricingSheet(_TblData As DataTable)
        With _TblData
            Dim TblDistributed As DataTable = ExpensesBreakDownDataTable(IMExpMoves_DAO.EnumIMExpMoves_Category.LC_Expenses)
            If Not IsNothing(TblDistributed) Then
                For Each Col_ As DataColumn In TblDistributed.Columns
                    If Col_.ColumnName.StartsWith("dcol") Then
                        _TblData.Columns.Add(Col_.ColumnName, GetType(Decimal))
                        For Each _Data_Row_ As DataRow In _TblData.Rows
                            _Data_Row_.Item(Col_.ColumnName) = GetItemExpenseShare(TblDistributed,
                                                                             _Data_Row_.Item("itemcode"), Val(Col_.ColumnName.Replace("dcol", "")))
                        Next
                    End If
                Next
            End If

        End With

    End Sub

    ''' <summary>
    ''' totalcustoms is the sum of all customs dcol shares for the item. Every row gets 0 when the
    ''' customs breakdown is Nothing.
    ''' </summary>
    Private Sub AppendTotalCustomsColumn_OnFinalPricingSheet(_TblData As DataTable)
        With _TblData
            .Columns.Add("totalcustoms", GetType(Decimal))
            Dim TblDistributed As DataTable = ExpensesBreakDownDataTable(IMExpMoves_DAO.EnumIMExpMoves_Category.Customs)

            For Each _Data_Row_ As DataRow In _TblData.Rows
                If IsNothing(TblDistributed) Then
                    _Data_Row_("totalcustoms") = 0
                Else
                    Dim total_ = 0D
                    For Each Col_ As DataColumn In TblDistributed.Columns
                        If Col_.ColumnName.StartsWith("dcol") Then
                            ' "dcol12".Replace gives "12", and Val turns it into the imetype 12.
                            total_ += GetItemExpenseShare(TblDistributed, _Data_Row_.Item("itemcode"), Val(Col_.ColumnName.Replace("dcol", "")))
                        End If
                    Next
                    _Data_Row_("totalcustoms") = total_
                End If

            Next

        End With
    End Sub

    ''' <summary>
    ''' Copies the totals rows, taking qty from invoiceqty. coinrate defaults to the LC rate so each
    ''' new row inherits it. Example: qty 10 at invoiceprice 30 and rate 5 gives invoicetotal 300
    ''' and totalcost 1500.
    ''' </summary>
    Private Function BuildFinalPricingSheet_Basic_DataTable(_InvoiceCoinRate As Decimal, _TblTotalItems As DataTable) As DataTable
        Dim ObjTbl_ As New DataTable("d")
        With ObjTbl_.Columns
            .Add("itemcode", GetType(Integer))
            .Add("qty", GetType(Decimal))
            .Add("code", GetType(String))
            .Add("partno", GetType(String))
            .Add("name", GetType(String))
            .Add("packsize", GetType(Integer))
            .Add("packcode", GetType(Integer))
            .Add("unit", GetType(String))
            .Add("invoiceprice", GetType(Decimal))
            .Add("invoicetotal", GetType(Decimal), "qty * invoiceprice")
            .Add("coinrate", GetType(Decimal)).DefaultValue = _InvoiceCoinRate
            .Add("totalcost", GetType(Decimal), "invoicetotal * coinrate")
        End With
        Dim New_Row_ As DataRow
        For Each _Data_Row_ As DataRow In _TblTotalItems.Rows
            New_Row_ = ObjTbl_.NewRow
            With New_Row_
                .Item("itemcode") = _Data_Row_.Item("itemcode")
                .Item("name") = _Data_Row_.Item("name")
                .Item("code") = _Data_Row_.Item("code")
                .Item("partno") = _Data_Row_.Item("partno")

                .Item("qty") = _Data_Row_.Item("invoiceqty")
                .Item("unit") = _Data_Row_.Item("unit")
                .Item("packsize") = _Data_Row_.Item("packsize")
                .Item("packcode") = _Data_Row_.Item("packcode")
                .Item("invoiceprice") = _Data_Row_.Item("price")
            End With
            ObjTbl_.Rows.Add(New_Row_)
        Next
        ObjTbl_.AcceptChanges()
        Return ObjTbl_
    End Function
#End Region


#Region "BreakDown Expenses"
    ''' <summary>
    ''' Holds one breakdown table per category, named "tbl" plus the category number. The getter
    ''' fills it and the setter replaces entries.
    ''' </summary>
    Private DSExpensesBreakDown As New DataSet("DS")
    ''' <summary>
    ''' Built once per category: one row per item from the totals view and one dcol column per
    ''' imetype in the category summary. The dcol columns are filled from stored detail amounts, and
    ''' totalcost is an expression summing them.
    ''' </summary>
    Public Property ExpensesBreakDownDataTable(ByVal _ImEtypeClass As IMExpMoves_DAO.EnumIMExpMoves_Category) As DataTable
        Get
            Dim _Tablename = "tbl" & _ImEtypeClass

            If IsNothing(DSExpensesBreakDown.Tables(_Tablename)) Then
                Dim ObjTbl_ As New DataTable(_Tablename)
                With ObjTbl_.Columns
                    .Add("code", GetType(String)).DefaultValue = ""
                    .Add("itemcode", GetType(Integer))
                    .Add("name", GetType(String))
                    .Add("qty", GetType(Decimal))
                    .Add("qtyname", GetType(String))
                    .Add("price", GetType(Decimal))
                    .Add("totalvalue", GetType(Decimal))
                    .Add("valuename", GetType(String))
                    .Add("packsize", GetType(Decimal))
                    .Add("packcode", GetType(Integer))
                    Dim _StrBuilder As New StringBuilder("")
                    For Each _DATA_ROW_ As DataRow In Me.GetExpMovesSummary_DataTable(_ImEtypeClass).Rows
                        With .Add("dcol" & _DATA_ROW_("imetype"), GetType(Decimal))
                            .DefaultValue = 0
                            ' DefaultValue 0 with AllowDBNull False keeps every dcol cell numeric,
                            ' so the totalcost and netcost expressions never add a null.
                            .AllowDBNull = False
                        End With

                        If _StrBuilder.Length > 0 Then
                            _StrBuilder.Append(" + ")
                        End If
                        _StrBuilder.Append("dcol" & _DATA_ROW_("imetype"))
                    Next
                    ' With no expense types the expression is empty, which leaves totalcost an
                    ' ordinary column.
                    .Add("totalcost", GetType(Decimal), _StrBuilder.ToString)
                End With
                Dim newrow_ As DataRow
                ' Rows are built only when total qty and value are nonzero, which also keeps the
                ' percentage divisions below from dividing by zero.
                If LCTotalItems_DataView.Count > 0 AndAlso (Not (Me.GetLCItems_Totalqty = 0) And Not (Me.GetLCItems_TotalValue = 0)) Then

                    For Each _DataRowView As DataRowView In LCTotalItems_DataView
                        newrow_ = ObjTbl_.NewRow
                        With newrow_
                            .Item("code") = _DataRowView("code")
                            .Item("name") = _DataRowView("name")
                            .Item("itemcode") = _DataRowView("itemcode")
                            .Item("qty") = _DataRowView.Item("invoiceqty")

                            ' Example: qty 10 with packsize 12 and total qty 40 gives "10.00 × 12
                            ' ( 25.00 % ) "; with packsize 1 the "× 12" part is left out.
                            .Item("qtyname") = IIf(_DataRowView.Item("packsize") = 1, Val(.Item("qty")).ToString("0.00"),
                                                   Val(.Item("qty")).ToString("0.00") & " × " & _DataRowView.Item("packsize")) & " ( " & CDec(_DataRowView.Item("invoiceqty") / Me.GetLCItems_Totalqty * 100).ToString("0.00") & " % ) "
                            .Item("price") = _DataRowView.Item("price")
                            .Item("packsize") = _DataRowView.Item("packsize")
                            .Item("packcode") = _DataRowView.Item("packcode")
                            .Item("totalvalue") = .Item("price") * .Item("qty")
                            ' Example: totalvalue 300 out of an LC total of 1200 gives "300.00 |
                            ' 25.00 %".
                            .Item("valuename") = Val(.Item("totalvalue")).ToString("#,##.00") & " | " & CDec(.Item("totalvalue") / Me.GetLCItems_TotalValue * 100).ToString("0.00") & " %"
                            For Each Col_ As DataColumn In ObjTbl_.Columns
                                If Col_.ColumnName.StartsWith("dcol") Then
                                    ' Each dcol cell receives the amount already stored for this
                                    ' item, type and category, or 0 if none.
                                    .Item(Col_.ColumnName) = GetItemExpDetail_Value(_DataRowView.Item("itemcode"), Val(Col_.ColumnName.Replace("dcol", "")), _ImEtypeClass)
                                End If
                            Next
                        End With
                        ObjTbl_.Rows.Add(newrow_)
                    Next
                End If
                ObjTbl_.AcceptChanges()
                DSExpensesBreakDown.Tables.Add(ObjTbl_)
            End If
            Return DSExpensesBreakDown.Tables("tbl" & _ImEtypeClass)
        End Get
        Set(ByVal value As DataTable)
            ' Stores a copy under the category's table name, replacing any existing one, so later
            ' edits to the caller's table do not reach the cache.
            Dim Table As DataTable
            Dim _Tablename = "tbl" & _ImEtypeClass
            If Not IsNothing(DSExpensesBreakDown.Tables(_Tablename)) Then
                DSExpensesBreakDown.Tables.Remove(_Tablename)
            End If
            Table = value.Copy()
            Table.TableName = _Tablename
            DSExpensesBreakDown.Tables.Add(Table)
            DSExpensesBreakDown.AcceptChanges()
        End Set
    End Property
    ''' <summary>
    ''' Stored per-item expense detail rows for this LC across all categories, loaded once.
    ''' GetItemExpDetail_Value filters them later.
    ''' </summary>
    Public Property GetLCExpDetails_Table As DataTable
        Get

            If IsNothing(LCExpDetails_Table_Property) Then
                Dim _DetailsColumns_ As New Generic.List(Of LCExpDetails_DAO.EnumColumns)
                Dim _DetailsCriteria_ As New Generic.List(Of LCExpDetails_DAO.Criteria)

                With _DetailsColumns_
                    .Add(LCExpDetails_DAO.EnumColumns.Itemcode)
                    .Add(LCExpDetails_DAO.EnumColumns.Amount)
                    .Add(LCExpDetails_DAO.EnumColumns.Estamount)
                    .Add(LCExpDetails_DAO.EnumColumns.Imetype)
                    .Add(LCExpDetails_DAO.EnumColumns.Imexpcategory)
                    .Add(LCExpDetails_DAO.EnumColumns.Itemcode)
                    .Add(LCExpDetails_DAO.EnumColumns.Precentage)

                End With

                With _DetailsCriteria_
                    ' The only criterion is lc = LCSerial.
                    .Add(New LCExpDetails_DAO.Criteria(LCExpDetails_DAO.EnumColumns.Lc, SoftexDAO.EnumDataType.Int, LCSerial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))

                End With


                Using _Dao = New LCExpDetails_DAO(ConnStr, DBName)
                    LCExpDetails_Table_Property = _Dao.GetDataTable(_DetailsColumns_, _DetailsCriteria_, Nothing, 0, Nothing, False, Nothing, Nothing).Tables(0)
                End Using

            End If

            Return LCExpDetails_Table_Property
        End Get
        Set(ByVal value As DataTable)
            LCExpDetails_Table_Property = value
        End Set
    End Property
    Private LCExpDetails_Table_Property As DataTable = Nothing


    ''' <summary>
    ''' Sums amount over stored rows matching item, type and category. The Select check returns 0
    ''' first because Compute over no matching rows gives DBNull.
    ''' </summary>
    Public ReadOnly Property GetItemExpDetail_Value(_ItemCode As Integer, _ImEtype As Integer, _ImExpCategory As IMExpMoves_DAO.EnumIMExpMoves_Category) As Decimal
        Get
            Dim TblExpDetails = GetLCExpDetails_Table

            If TblExpDetails.Select("itemcode=" & _ItemCode & " and imetype=" & _ImEtype &
                                    " and imexpcategory=" & _ImExpCategory).Length = 0 Then
                Return 0
            End If


            Return TblExpDetails.Compute("sum(amount)", "itemcode=" & _ItemCode & " and imetype=" & _ImEtype &
                                                " and imexpcategory=" & _ImExpCategory)
        End Get
    End Property

    ''' <summary>
    ''' Reads the item's dcol value for one type from a breakdown table, or 0 when the item has no
    ''' row there.
    ''' </summary>
    Private ReadOnly Property GetItemExpenseShare(_TblExpensesBreakDown As DataTable, _ItemCode As Integer,
                                         _ImEtype As Integer) As Decimal
        Get
            Using _View As New DataView(_TblExpensesBreakDown)
                With _View

                    .RowFilter = "itemcode=" & _ItemCode
                    If .Count > 0 Then
                        Return Val(.Item(0)("dcol" & _ImEtype))

                    End If
                End With

            End Using
            Return 0
        End Get
    End Property

    ''' <summary>
    ''' Total of one dcol column over all rows, or 0 when the column is missing or the table is
    ''' empty.
    ''' </summary>
    Public ReadOnly Property GetImEtypeTotalDistributedValue(_BreakDownDataTable As DataTable, _ImEtype As Integer) _
        As Decimal
        Get
            If IsNothing(_BreakDownDataTable.Columns("dcol" & _ImEtype)) OrElse _BreakDownDataTable.Rows.Count = 0 Then
                Return 0
            End If

            Return _BreakDownDataTable.Compute("sum(dcol" & _ImEtype & ")", "")
        End Get
    End Property

    ''' <summary>
    ''' Replaces the stored detail rows for this LC and category. Existing rows are deleted, then
    ''' one row is inserted per item and dcol column, all in one transaction. Any DAO failure
    ''' throws, rolls back, logs and returns False. On success the category's breakdown cache is
    ''' replaced by a copy of _TBLData.
    ''' </summary>
    Public Function Save_LCExpDetails_DataTable_ToDataBase(ByVal _TBLData As DataTable, ByVal _ImExpType As IMExpMoves_DAO.EnumIMExpMoves_Category) As Boolean
        Using con_ = New SqlConnection(ConnStr)

            Using _LCExpDetlsdao = New LCExpDetails_DAO(ConnStr, DBName)

                Dim tran = DirectCast(Nothing, SqlTransaction)
                Try
                    con_.Open()
                    tran = con_.BeginTransaction

                    Dim ExpDetailsCriteria = New List(Of LCExpDetails_DAO.Criteria)
                    With ExpDetailsCriteria
                        .Add(New LCExpDetails_DAO.Criteria(LCExpDetails_DAO.EnumColumns.Lc, SoftexDAO.EnumDataType.Int, LCBasicData.Serial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))

                        .Add(New LCExpDetails_DAO.Criteria(LCExpDetails_DAO.EnumColumns.Imexpcategory, SoftexDAO.EnumDataType.Int, _ImExpType, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))

                    End With


                    ' Deleting first means rows for expense types no longer present in _TBLData do
                    ' not survive.
                    If Not _LCExpDetlsdao.DeleteSomeItems(ExpDetailsCriteria, tran) Then
                        Throw New Exception("Internal DAO Error in DeleteSomeItems")
                    End If


                    With _TBLData

                        For Each ROW_ As DataRow In .Rows
                            For Each Col_ As DataColumn In .Columns
                                If Col_.ColumnName.StartsWith("dcol") Then
                                    ' The imetype comes from the column name. Values of 0 are
                                    ' inserted too.
                                    Dim InsertRes = _LCExpDetlsdao.SaveData(0, LCSerial, Val(Col_.ColumnName.Replace("dcol", "")), _ImExpType, ROW_(Col_.ColumnName), 0, Scode, 0, ROW_("qty"), ROW_("itemcode"), ROW_("packsize"), ROW_("packcode"), tran).Result_
                                    If InsertRes <> SoftexDAO.Result.Success Then
                                        Throw New Exception("Internal Dao Error in SaveData : Add New Mode")
                                    End If
                                End If
                            Next

                        Next
                    End With




                    tran.Commit()
                    con_.Close()
                    _TBLData.AcceptChanges()
                    ' Only the breakdown cache is updated here; the table held by
                    ' GetLCExpDetails_Table keeps the contents it loaded earlier.
                    Me.ExpensesBreakDownDataTable(_ImExpType) = _TBLData
                    Return True
                Catch ex As Exception

                    ' tran is still Nothing when Open or BeginTransaction failed, so there is
                    ' nothing to roll back.
                    If Not IsNothing(tran) Then tran.Rollback()
                    Dim Err_ = ex.ToString & " :: IMLC_DataProcessor.Save_LCExpDetails_DataTable_ToDataBase"
                    LogError(Err_)
                    Return False
                End Try
            End Using
        End Using
    End Function
#End Region





End Class
