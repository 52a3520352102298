Imports SoftexEngine.Data_Handling_Modules
Imports SoftexEngine.OptionalParameters

''' <summary>
''' Every routine here changes the passed table in place: it adds any missing columns and fills
''' them from the given lookup tables.
''' </summary>
Public Module FastCache
    ''' <summary>
    ''' With CallAcceptChanges True, the table is committed before and after the fill, so the
    ''' filled values do not leave rows in the Modified state. The first AcceptChanges also removes
    ''' rows that were marked Deleted.
    ''' </summary>
    Public Sub AttachItemData(ByRef TblData As DataTable, ByRef ITems_ As DataTable, Optional ByVal ItemCodeFieldName As String = "serial", Optional ByVal AddName As Boolean = True, Optional ByVal AddCode As Boolean = False, Optional ByVal AddPartno As Boolean = False, Optional ByVal CallAcceptChanges As Boolean = True, _
    Optional ByVal AddUnit As Boolean = False, Optional ByVal AddPackSize As Boolean = False, Optional ByVal AddItemEName_ As Boolean = False)
        '1.GET ALL ITEMS DATA
        '2.ADD NAME FIELD IF NO EXISTS
        '3.ADD CODE FIELD IF NO EXISTS
        '4.ADD part number FIELD IF NO EXISTS
        '5.add unit field if no exists 
        '6.add packsize field if no exists

        If CallAcceptChanges Then TblData.AcceptChanges()

        'step 2
        If AddName AndAlso IsNothing(TblData.Columns("name")) Then TblData.Columns.Add("name", GetType(String))

        'step 3
        If AddCode AndAlso IsNothing(TblData.Columns("code")) Then TblData.Columns.Add("code", GetType(String))

        'step 4
        If AddPartno AndAlso IsNothing(TblData.Columns("partno")) Then TblData.Columns.Add("partno", GetType(String))

        'step 5
        If AddUnit AndAlso IsNothing(TblData.Columns("unit")) Then TblData.Columns.Add("unit", GetType(String))
        If AddPackSize AndAlso IsNothing(TblData.Columns("packsize")) Then TblData.Columns.Add("packsize", GetType(Decimal))
        If AddItemEName_ AndAlso IsNothing(TblData.Columns("ename")) Then TblData.Columns.Add("ename", GetType(String))

        ' On an empty table the columns above are still added, so callers can bind to them
        ' either way.
        If TblData.Rows.Count > 0 Then
            ' This order fixes the indexes read below: 0 name, 1 code, 2 partno, 3 unit, 4
            ' packsize, 5 ename. Reordering the list changes which value lands in which
            ' column.
            Dim requiredCols As New List(Of String)

            With requiredCols
                .Add("name") : .Add("code") : .Add("partno") : .Add("unit")
                .Add("packsize") : .Add("ename")
            End With


            Dim currentRow As DataRow
            Dim ItemData As ArrayList

            For Each currentRow In TblData.Rows
                ' Reading a Deleted row's items throws. This check matters only when
                ' CallAcceptChanges is False, because the earlier commit already dropped such
                ' rows.
                If Not currentRow.RowState = DataRowState.Deleted Then
                    ' The row's ItemCodeFieldName value is matched against the serial column
                    ' of ITems_. An empty result leaves this row's columns as they were.
                    ItemData = GetDataBySerial(currentRow.Item(ItemCodeFieldName), ITems_, requiredCols, "serial")
                    If ItemData.Count > 0 Then
                        If AddName Then currentRow.Item("name") = ItemData.Item(0)
                        If AddCode Then currentRow.Item("code") = ItemData.Item(1)
                        If AddPartno Then currentRow.Item("partno") = ItemData.Item(2)
                        If AddUnit Then currentRow.Item("unit") = ItemData.Item(3)
                        If AddPackSize Then currentRow.Item("packsize") = ItemData.Item(4)
                        If AddItemEName_ Then
                            currentRow.Item("ename") = ItemData.Item(5)
                        End If
                    End If

                    ItemData = Nothing
                End If
            Next
        End If

        ' Commits the filled columns so that later change tracking, such as GetChanges, does
        ' not report them.
        If CallAcceptChanges Then TblData.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Unlike the other routines, CallAcceptChanges defaults to False here. Filled rows stay
    ''' Modified unless the caller passes True.
    ''' </summary>
    Public Sub AttachCoinName(ByRef TblData As DataTable, ByRef Coins As DataTable, Optional ByVal CoinIdFieldName As String = "coin", Optional ByVal CoinNameFieldName As String = "CoinName", Optional ByVal CallAcceptChanges As Boolean = False)
        If IsNothing(TblData.Columns(CoinNameFieldName)) Then TblData.Columns.Add(CoinNameFieldName, GetType(String))
        Dim currentRow As DataRow
        For Each currentRow In TblData.Rows
            If Not currentRow.RowState = DataRowState.Deleted Then
                currentRow.Item(CoinNameFieldName) = GetDataBySerial(currentRow.Item(CoinIdFieldName), Coins, "name")
            End If
        Next

        If CallAcceptChanges Then TblData.AcceptChanges()
    End Sub

    ''' <summary>
    ''' Each client is looked up once in ClientsCache_. The area, city, ctype and branch ids
    ''' found there are then resolved to names in their own caches.
    ''' </summary>
    Public Sub AttachClientData(ByRef TblData_ As DataTable, ByVal ClientIDFieldName_ As String, ByVal AddClientName_ As Boolean, ByVal AddBranchName_ As Boolean, ByVal AddCityName_ As Boolean, ByVal AddAreaName_ As Boolean, ByVal AddCtypeName_ As Boolean, ByVal ClientsCache_ As DataTable, _
             Optional ByVal CtypesCache_ As DataTable = Nothing, Optional ByVal CitiesCache_ As DataTable = Nothing, Optional ByVal AreasCache_ As DataTable = Nothing, Optional ByVal BranchesCache_ As DataTable = Nothing, _
                                Optional ByVal ClientNameColumn_ As String = "name", Optional ByVal BranchNameColumn_ As String = "branchname", Optional ByVal CityNameColumn_ As String = "CityName", _
                                Optional ByVal AreaNameColumn_ As String = "AreaName", Optional ByVal CtypeNameColumn_ As String = "CtypeName", Optional ByVal CallAcceptChanges_ As Boolean = True)

        'This is method will add the client data(name,city,area,ctype) by the names to any 
        'this function search in the cache for the related record

        'NOTE: THIS FUNCTION DOSENT DELETE THE BRANCH COLUMN


        Dim requiredCols As List(Of String)

        ' A column that already exists under the given name is reused with its existing type.
        With TblData_.Columns
            If AddClientName_ AndAlso IsNothing((.Item(ClientNameColumn_))) Then .Add(ClientNameColumn_, GetType(String))
            If AddCityName_ AndAlso IsNothing((.Item(CityNameColumn_))) Then .Add(CityNameColumn_, GetType(String))
            If AddAreaName_ AndAlso IsNothing((.Item(AreaNameColumn_))) Then .Add(AreaNameColumn_, GetType(String))
            If AddCtypeName_ AndAlso IsNothing((.Item(CtypeNameColumn_))) Then .Add(CtypeNameColumn_, GetType(String))
            If AddBranchName_ AndAlso IsNothing((.Item(BranchNameColumn_))) Then .Add(BranchNameColumn_, GetType(String))
        End With

        ' A cache that was not supplied is loaded once per call, and only when its name is
        ' requested.
        If AddBranchName_ AndAlso IsNothing(BranchesCache_) Then BranchesCache_ = GetBranchesTbl(False)
        If AddCtypeName_ AndAlso IsNothing(CtypesCache_) Then CtypesCache_ = GetCtypesTbl()
        If AddCityName_ AndAlso IsNothing(CitiesCache_) Then CitiesCache_ = GetcitiesTbl()
        If AddAreaName_ AndAlso IsNothing(AreasCache_) Then AreasCache_ = GetAreasTbl()

        ' This order fixes the indexes read below: 0 area, 1 city, 2 ctype, 3 branch, 4 name.
        requiredCols = New List(Of String)
        With requiredCols
            .Add("area") : .Add("city") : .Add("ctype") : .Add("branch") : .Add("name")
        End With

        Dim currentRow As DataRow
        For Each currentRow In TblData_.Rows
            If Not currentRow.RowState = DataRowState.Deleted Then
                Dim CurrentRowClientData As ArrayList = GetDataBySerial(currentRow.Item(ClientIDFieldName_), ClientsCache_, requiredCols, "serial")

                If CurrentRowClientData.Count > 0 Then
                    ' Val turns the stored id into a number. Text that does not start with
                    ' digits becomes 0.
                    If AddAreaName_ Then currentRow.Item(AreaNameColumn_) = GetDataBySerial(Val(CurrentRowClientData.Item(0)), AreasCache_, "name")
                    If AddCityName_ Then currentRow.Item(CityNameColumn_) = GetDataBySerial(Val(CurrentRowClientData.Item(1)), CitiesCache_, "name")
                    If AddCtypeName_ Then currentRow.Item(CtypeNameColumn_) = GetDataBySerial(Val(CurrentRowClientData.Item(2)), CtypesCache_, "name")
                    If AddBranchName_ Then currentRow.Item(BranchNameColumn_) = GetDataBySerial(Val(CurrentRowClientData.Item(3)), BranchesCache_, "name")
                    If AddClientName_ Then currentRow.Item(ClientNameColumn_) = CurrentRowClientData.Item(4)
                End If

                CurrentRowClientData = Nothing
            End If
        Next

        If CallAcceptChanges_ Then TblData_.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Relations run before the pack conversion, so the conversion sees the table as the
    ''' relations step left it. The table is committed once at the end when
    ''' CallAcceptChangesAfterProcessing_ is True.
    ''' </summary>
    Public Sub ShapeInventoryDataTable_BasedOn_SystemSettings(ByRef TBL_ As DataTable, ByVal ItemsCache_ As DataTable, ByVal _ItemsPacksCache As DataTable, _
                                                              ByVal ItemsRelationsCache_ As DataTable, ByVal ItemSerialColName_ As String, _
                                                              Optional QtyColName_ As String = "", Optional CallAcceptChangesAfterProcessing_ As Boolean = True, _
                                                              Optional MultipleStore_ As Boolean = False, _
                                                              Optional MultipleStoreColName_ As String = "", Optional ByVal ProcessPriceCol_ As OptionalString = Nothing, _
                                                              Optional ByVal AppendUnitOnItemNameCol_ As OptionalString = Nothing, _
                                                              Optional ColsToProcess_SecondaryColumns_ As List(Of String) = Nothing, Optional ByVal Pack_Or_Unit_Default_Value_ As OptionalBoolean = Nothing)
        '    IMPORTANT NOTE: 
        '       BEFORE USING THIS FUNCTION IN ANY REPORT AND AFTER CHECKING SOFTEX SETTINGS STRING OF THE NEEDED KEY ALLOW_INVENTORY_RELATIONS. YOU SHOULD INCLUDE THE ITEMS RELATIONS AS SECONDARY COLUMN IN THE MAIN DATA SOURCE

        '***********************************************
        'Inventory relations Items
        '***********************************************
        If Not IsNothing(ItemsRelationsCache_) Then
            ' Relations are processed only when a relations cache is supplied and the
            ' ItemsRelations_Functionality key exists.
            If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.ItemsRelations_Functionality) Then
                ItemsRelationsAccount.ProcessInventoryRelations(TBL_, ItemsCache_, ItemsRelationsCache_, ItemSerialColName_, QtyColName_, MultipleStore_, MultipleStoreColName_)
            End If
        End If
        '***********************************************

        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Allow_Inventory_ItemsPacks_Calculation) Then
            ' The commit argument is left out here, so it defaults to False. The single commit
            ' happens at the end of this routine.
            ShapeItemsQuantitiesOverMainItemUnit(TBL_, _ItemsPacksCache, ItemsCache_, ItemSerialColName_, QtyColName_, , AppendUnitOnItemNameCol_, ProcessPriceCol_, ColsToProcess_SecondaryColumns_)

        Else
            'If we disabled the allowance of processing item relations the reports asks the user to select the unit or pack 
            If WebAccess.Working_Under_WebEnvironment = False Then
                If SoftexSetupCode.CheckKey(SoftexSetupKeys.GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.Allow_Generating_Inventory_Reports_With_Pack_or_Unit)) = True Then
                    Dim dr As DataRow

                    Dim itid As Integer
                    Dim packsize As Integer
                    Dim col As String
                    Dim Display_Pack As Boolean = False
                    ' A supplied value skips the dialog. Without one, FrmDisplayPack is shown
                    ' and only a Yes answer selects packs.
                    If IsNothing(Pack_Or_Unit_Default_Value_) Then
                        Using form As New FrmDisplayPack
                            If form.ShowDialog() = DialogResult.Yes Then
                                Display_Pack = True
                            End If
                        End Using
                    Else
                        Display_Pack = Pack_Or_Unit_Default_Value_.Value
                    End If

                    If Display_Pack Then
                        For Each dr In TBL_.Rows
                            If dr.RowState = DataRowState.Deleted Then Continue For
                            itid = dr(ItemSerialColName_)
                            ' packsize is an Integer, so the value from Val is rounded to a
                            ' whole number.
                            packsize = Val(GetDataBySerial(itid, ItemsCache_, "packsize"))
                            ' An unknown item or a pack size of zero or less counts as 1. The
                            ' division then leaves values unchanged and never divides by zero.
                            ' For example, qty 24 with packsize 12 becomes 2.
                            If packsize <= 0 Then packsize = 1
                            'processing item calculated columns 
                            If QtyColName_.Trim.Length > 0 AndAlso Not IsDBNull(dr(QtyColName_)) Then dr(QtyColName_) /= packsize
                            If Not IsNothing(ColsToProcess_SecondaryColumns_) Then
                                For Each col In ColsToProcess_SecondaryColumns_
                                    If col.Trim.Length > 0 AndAlso Not IsDBNull(dr(col)) Then dr(col) /= packsize
                                Next
                            End If
                        Next
                    End If
                End If
            End If

        End If

        ' Commits quantities, prices and names from every path above in one step.
        If CallAcceptChangesAfterProcessing_ Then TBL_.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Converts unit quantities to packs of the item's main unit. Quantity columns are divided
    ''' by packsize and the price is multiplied by it, so quantity times price is unchanged.
    ''' </summary>
    Private Sub ShapeItemsQuantitiesOverMainItemUnit(ByRef _TBL As DataTable, ByRef _ItemsPacksCache As DataTable, ByVal _ItemsCache As DataTable, ByVal _ItemSerialColumn As String, ByVal _QtyColumn As String, Optional ByVal _CallAcceptChangesAfterProcessing As Boolean = False, _
                                        Optional ByVal _UnitAppendBeforeItemName_ItemcolumnName As OptionalString = Nothing, _
                                        Optional ByVal _ProcessUnitPrice_PriceColumn As OptionalString = Nothing, Optional ByVal _ColsToProcess As List(Of String) = Nothing)
        'STEPS:
        '   1.process the rows of the data source, 
        '   2.get the pack size (if >1 or <>0) of the main unit of the item
        '   3. divide the qty of the item and all the columns of the source data table related to the item qty 
        '   4. append the unit name to the item name
        '   5.process the price of the item (processing the prices columns are mostly related to items that have been added from relations)

        'Inputs:
        '   ByVal _ColsToProcess is a List that contains the names of qty/values columns for items that have been added in the 
        '   item relations functionality.


        'step 1:
        AttachItemData(_TBL, _ItemsCache, _ItemSerialColumn, False, False, , False, True, True)

        ' The AttachItemData call above adds the unit and packsize columns without committing
        ' the table.
        Dim currentrow As DataRow
        For Each currentrow In _TBL.Rows
            If Not currentrow.RowState = DataRowState.Deleted Then

                'step2:get the pack size of the item 
                If Not IsDBNull(currentrow("packsize")) AndAlso Not (currentrow("packsize") = 1 OrElse currentrow("packsize") = 0) Then
                    'check pack size if it is one or zero do not touch rows

                    'step 3:
                    'processing quantities columns
                    If _QtyColumn.Trim.Length > 0 AndAlso Not IsDBNull(currentrow.Item(_QtyColumn)) Then currentrow.Item(_QtyColumn) /= currentrow.Item("packsize")

                    ' Secondary columns are divided by the same pack size as the quantity.
                    ' DBNull cells are skipped.
                    If Not IsNothing(_ColsToProcess) Then
                        For Each col As String In _ColsToProcess
                            If col.Trim.Length > 0 AndAlso Not IsDBNull(currentrow.Item(col)) Then currentrow.Item(col) /= currentrow.Item("packsize")
                        Next
                    End If
                    'end step 3

                    'step 4:
                    'Append unit name
                    If Not IsNothing(_UnitAppendBeforeItemName_ItemcolumnName) AndAlso
                    _UnitAppendBeforeItemName_ItemcolumnName.Enabled Then currentrow.Item(_UnitAppendBeforeItemName_ItemcolumnName.Value) &= GetPackNameSizeString(currentrow.Item("unit").ToString(), currentrow.Item("packsize"))

                    'step 5
                    'process prices
                    If Not IsNothing(_ProcessUnitPrice_PriceColumn) AndAlso _ProcessUnitPrice_PriceColumn.Enabled AndAlso Not IsDBNull(currentrow.Item(_ProcessUnitPrice_PriceColumn.Value)) Then
                        ' For example, 36 units at 5 become 3 packs at 60, and the total stays
                        ' 180. A zero price is left as it is.
                        If currentrow.Item(_ProcessUnitPrice_PriceColumn.Value) <> 0 Then currentrow.Item(_ProcessUnitPrice_PriceColumn.Value) *= currentrow.Item("packsize")
                    End If
                End If
            End If
        Next

        If _CallAcceptChangesAfterProcessing Then _TBL.AcceptChanges()
    End Sub


    ''' <summary>
    ''' Returns four spaces, a bar and the unit name. The caller appends this after the current
    ''' item name.
    ''' </summary>
    Private Function GetPackNameSizeString(ByVal UnitName As String, ByVal _PackSize As Integer) As String
        Return "    |" + UnitName
    End Function

End Module
