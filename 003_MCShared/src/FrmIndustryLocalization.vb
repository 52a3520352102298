' Lets a user rename the captions that other screens read from setup keys: item group and
' classification labels, stock-voucher column titles, cost center and activity labels, and stock
' document names. Load fills the category combo. Picking a category refills the list, and each
' entry's code is either a localization field or a document type. Modify prompts for new text and
' writes it to the setup store and then the local cache. Reset deletes the stored key and blanks
' the cached value. Both handlers read the category again to decide how to cast the selected list
' code.
Imports SoftexEngine

Public Class FrmIndustryLocalization

#Region "Types"


    ''' <summary>
    ''' Shows the List of Options Type To Choose From . . .
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumOptionType
        ''' <summary>
        ''' These values are the item codes stored in txttype and cast back in the handlers, so the
        ''' Select Case and both button handlers depend on them staying as they are.
        ''' </summary>
        Items = 0
        Documents = 1
        DocumentNames_Localization = 2
        EntitiesAccountsNames = 3
    End Enum

#End Region


    ''' <summary>
    ''' The two base-form flags are set only after InitializeComponent, so the designer's defaults
    ''' are overridden rather than reapplied.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

        Me.DisableClear = True
        Me.DisableLastSettings = True

    End Sub

    Private Sub FrmIndustryLocalization_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Each category caption carries its EnumOptionType value as its code, and GetCodex returns
        ' that value later, so the display text can change freely without breaking the dispatch.
        With txttype
            .AddItem("بيانات الأصناف", EnumOptionType.Items)
            .AddItem("حقول و خانات مستندات الحركة اليومية للأصناف و المخازن", EnumOptionType.Documents)
            .AddItem("تعديل أسماء المستندات المخزنية بناء على طبيعة العمل", EnumOptionType.DocumentNames_Localization)
            .AddItem("تعديل مسمى الحسابات الرئيسية بالنظام", EnumOptionType.EntitiesAccountsNames)
        End With
        ' There is no batch save. Modify and reset each write one key at once, so the save button
        ' is hidden.
        BtnSave.Hide()
    End Sub

    ''' <summary>
    ''' Rebuilds Lst every time the category changes, so the list only holds entries that belong to
    ''' the current category. The button handlers rely on this when they cast Lst's code by
    ''' category.
    ''' </summary>
    Private Sub txttype_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles txttype.SelectedIndexChanged
        With Lst
            ' Clearing comes before the selection check, so a cleared combo (index -1) leaves an
            ' empty list instead of stale entries from the previous category.
            .Items.Clear()
            If txttype.SelectedIndex <> -1 Then
                Select Case txttype.GetCodex
                    ' The codes here, and in the Items and Documents branches, are localization
                    ' field values, which the handlers turn into setup key names through
                    ' GetKeyName.
                    Case EnumOptionType.EntitiesAccountsNames
                        ' CostAccountSingle
                        ' CostAccountPlural
                        ' ActivityAccountSingle
                        ' ActivityAccountPlural
                        .AddItem("مركز تكلفة - مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.CostCenter_Single)
                        .AddItem("مركز تكلفة - جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.CostCenter_Plural)

                        .AddItem("نشاط تحليلى- مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Activity_Single)
                        .AddItem("نشاط تحليلى- جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Activity_Plural)
                    Case EnumOptionType.Items

                        ' mainGroupSing
                        ' mainGroupPl
                        ' SecondryGroupSingF2
                        ' SecondryGroupPlF2 
                        ' Item_Cl_1_On_ItemVouchers_SI
                        ' Item_Cl_1_On_ItemVouchers_PL
                        ' Item_Cl_2_On_ItemVouchers_SI
                        ' Item_Cl_2_On_ItemVouchers_PL

                        .AddItem("المجموعة الرئيسية - تقسيم 1 - مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_MainGroup_Single)
                        .AddItem("المجموعة الرئيسية - تقسيم 1 - جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_MainGroup_Plural)


                        .AddItem("المجموعة الفرعية - تقسيم 2 - مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SubGroup_single)
                        .AddItem("المجموعة الفرعية - تقسيم 2 - جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SubGroup_Plural)


                        ' Each classification gets a singular and a plural entry. The sample word
                        ' is part of the caption text only, and the code is the field value.
                        .AddItem("تصنيف الأصناف (1) على مستندات الحركة اليومية" & " | " & "مثال: اللون" & " | " & "مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_c1_Single)
                        .AddItem("تصنيف الأصناف (1) على مستندات الحركة اليومية" & " | " & "مثال: الألوان" & " | " & "جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_c1_Plural)

                        .AddItem("تصنيف الأصناف (2) على مستندات الحركة اليومية" & " | " & "مثال: المقاس" & " | " & "مفرد", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_c2_Single)
                        .AddItem("تصنيف الأصناف (2) على مستندات الحركة اليومية" & " | " & "مثال: المقاسات" & " | " & "جمع", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_c2_Plural)

                        ' The caption joins an Arabic description and an English label with " | ",
                        ' and only the code is used for storage.
                        .AddItem("حقل رقم القطعة ببيانات الصنف" & " | " & "Part No.", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.items_PartNo_Field)

                        'Selling Prices Captions 
                        ' Default_SellingPrice_1_Lbl
                        ' Default_SellingPrice_2_Lbl
                        ' Default_SellingPrice_3_Lbl
                        ' Default_SellingPrice_4_Lbl

                        .AddItem("سعر بيع 1", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_1)
                        .AddItem("سعر بيع 2", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_2)
                        .AddItem("سعر بيع 3", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_3)
                        .AddItem("سعر بيع 4", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_4)

                    Case EnumOptionType.Documents
                        ' Store 14 Doc_Store_Name_ColumnCaption 
                        ' W.H to Warehouse 16 Doc_StoreTo_ColumnCaption
                        ' Warehouse to W.H 15 Doc_StoreFrom_ColumnCaption
                        ' Sell Price Lot 13 Doc_Sell_Price_Lot_ColumnCaption 
                        ' Doc_NoteColumn_CustomCaption
                        ' Doc_Sales_Tax_Label_Caption
                        ' Doc_BarCode_ColumnCaption
                        ' Item_Amount_In_Great_Unit_ColumnCaption
                        ' Item_Amount_In_Small_Unit_ColumnCaption
                        ' UserField_1_ColumnCaption
                        ' UserField_2_ColumnCaption
                        ' UserField_3_ColumnCaption
                        ' Adds_FieldsInDocs_CustomCaption
                        ' Decreases_FieldsInDocs_CustomCaption
                        ' Item_Discount_Name
                        ' Doc_SalesTaxes_Label_Caption

                        .AddItem("مسمى إسم المخزن على مستندات المخزن", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreName)
                        .AddItem("مسمى مخزن الصرف على مستندات المخزن", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreOut)
                        .AddItem("مسمى مخزن الإضافة على مستندات المخزن", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreIn)
                        .AddItem("مسمى عمود رقم التشغيلة بالمستندات", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.BatchNo)
                        .AddItem("مسمى عمود ملاحظات الصنف بالمستندات", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemRemarks_On_Vouchers)

                        .AddItem("مسمى عمود ضريبة المبيعات داخل المستند", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.SalesTaxes_ColumnName_WithinVoucher)
                        .AddItem("مسمى عمود رقم الصنف داخل المستند عند الطباعة", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemRowNo_ColumnName_WithinVoucherPrint)


                        .AddItem("مسمى عمود الكمية بالمستندات", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Qty_ColumnTitle)
                        .AddItem("مسمى عمود العدد | الكمية 2 بالمستندات", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Qty2_ColumnTitle)

                        ' The @a, @b and @c suffixes are display text in the entry, and each
                        ' entry's stored key comes from its field code alone.
                        .AddItem("مسمى عمود الحقل الإضافى 1 | @a", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField1)
                        .AddItem("مسمى عمود الحقل الإضافى 2 | @b", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField2)
                        .AddItem("مسمى عمود الحقل الإضافى 3 | @c", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField3)

                        .AddItem("مسمى خانة الإضافات على مستندات الحركة اليومية للأصناف", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Additions_FieldTitle)

                        .AddItem("مسمى خانة الخصومات على مستندات الحركة اليومية للأصناف", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Discount_FieldTitle)
                        .AddItem("مسمى خانة خصم الصنف | الخصم التجارى على كل صنف بالإذن", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemDiscountColumn_OnVoucher)
                        .AddItem("مسمى خانةإجمالى  ضريبة المبيعات فى ذيل المستند", Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.SalesTaxes_Total_FieldName_OnVoucherFooterPrint)
                    ' Unlike the other branches, entries here carry document type codes, so the
                    ' handlers build the key from the document's custom-name option instead of a
                    ' localization field.
                    Case EnumOptionType.DocumentNames_Localization

                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Items_In_Doc)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Items_Out_Doc)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Inner_Transfer)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Items_Conversion_And_Processing_Document)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Purchase_Invoice)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Purchasing_Order)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Inner_Purchases)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Purchase_Return)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Sales_Order)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Sales_Invoice)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Inner_Sales)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Sales_Return)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.SalesOfferRequest)
                        AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.SalesOffer)

                        ' Factory and outer-station documents are only offered when the industrial
                        ' module is installed, so they cannot be renamed without it.
                        If SoftexSetupKeys.IsModuleInstalled_Industrial Then
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory)
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store)

                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory)
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Production_from_Factory_to_Store)
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store)

                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station)
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Material_In_From_Outer_Station)
                        End If

                        ' The first custom document appears only when its enabling setup key
                        ' exists.
                        If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Enable_CustomDoc_1_OnSystem) Then
                            AddDocItemToList_ShortcutMethod(SystemEnums.EnumDocTypes.Custom_Doc_1)
                        End If

                End Select
            End If
        End With
    End Sub

    ''' <summary>
    ''' Adds one document type to Lst with K as its code. The text shows the name from GetDocname
    ''' with False, and adds " = " and the name from GetDocname with True when the two differ.
    ''' </summary>
    Private Sub AddDocItemToList_ShortcutMethod(ByVal K As SystemEnums.EnumDocTypes)
        ' The two names are compared lower-cased, so a difference in letter case alone does not
        ' count. If both calls return "Sales Invoice" the entry reads just that. If the True call
        ' returns "Bill" the entry reads "Sales Invoice = Bill".
        Lst.AddItem(SharedFunctions.GetDocname(K, False) & IIf(SharedFunctions.GetDocname(K, False).ToLower = SharedFunctions.GetDocname(K, True).ToLower, "", " = " & SharedFunctions.GetDocname(K, True)), K)
    End Sub

    ''' <summary>
    ''' Puts the selected caption back to its default by removing its stored setup key. Nothing
    ''' happens without a selection, and the user must confirm first.
    ''' </summary>
    Private Sub btnreset_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnreset.Click
        If Lst.SelectedIndex <> -1 Then
            ' The category decides how Lst's code is read: as a document type for document names,
            ' otherwise as a localization field.
            Dim sptype As EnumOptionType = CType(txttype.GetCodex(), EnumOptionType)
            If sptype = EnumOptionType.DocumentNames_Localization Then
                Dim DocType As SystemEnums.EnumDocTypes = CType(Lst.GetCodex, SystemEnums.EnumDocTypes)
                If Softex_Library_Variables_and_Routines.Conf("تأكيد حذف اى تسمية للمستند: " & SharedFunctions.GetDocname(DocType, False)) Then
                    Cursor = Cursors.WaitCursor
                    Try
                        ' The document's key name comes from its custom-name option, the same key
                        ' that BtModify writes, so reset undoes exactly what modify stored.
                        SoftexSetupCode.DeleteSoftexSetup(SoftexSetupKeys.GetVoucherOption_KeyName(DocType, SoftexSetupKeys.EnumDocumentOption.Document_CustomName))
                        ' The database delete does not change the in-memory copy, so the cached
                        ' value is set to an empty string straight after. Other screens in this
                        ' session then stop showing the old custom text.
                        SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache(SoftexSetupKeys.GetVoucherOption_KeyName(DocType, SoftexSetupKeys.EnumDocumentOption.Document_CustomName), "")

                        Softex_Library_Variables_and_Routines.Msg("تم استرجاع القيمة الأساسية بنجاح . . . ")
                    Catch ex As Exception
                        ' A failure in either call is logged with a tag naming this handler and
                        ' reported through the generic connection error. The Finally block still
                        ' restores the cursor.
                        Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ FrmIndustryLocalization.btnreset_Click")
                        Softex_Library_Variables_and_Routines.Connerror()
                    Finally
                        Cursor = Cursors.Arrow
                    End Try
                End If
            Else
                ' For field captions, the confirmation shows Lst's current text, which is the
                ' entry's description.
                If Softex_Library_Variables_and_Routines.Conf("تأكيد حذف اى تسمية لتعريف: " & Lst.Text) Then
                    Cursor = Cursors.WaitCursor
                    Try
                        ' GetKeyName maps the field code to its setup key. The same mapping is
                        ' used for the cache update below, so store and cache hit the same key.
                        SoftexSetupCode.DeleteSoftexSetup(Softex_IndustryLocalization_Setup_Class.GetKeyName(CType(Lst.GetCodex, Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields)))
                        SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache(Softex_IndustryLocalization_Setup_Class.GetKeyName(CType(Lst.GetCodex, Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields)), "")

                        Softex_Library_Variables_and_Routines.Msg("تم استرجاع القيمة الأساسية بنجاح . . . ")
                    Catch ex As Exception
                        Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ FrmIndustryLocalization.btnreset_Click")
                        Softex_Library_Variables_and_Routines.Connerror()
                    Finally
                        Cursor = Cursors.Arrow
                    End Try
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prompts for a new caption for the selected entry and saves it. The prompt is pre-filled with
    ''' the currently stored value, and the order is database first, then the local cache.
    ''' </summary>
    Private Sub BtModify_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtModify.Click
        If Lst.SelectedIndex <> -1 Then
            Dim sptype As EnumOptionType = CType(txttype.GetCodex(), EnumOptionType)
            If sptype = EnumOptionType.DocumentNames_Localization Then
                Dim DocType As SystemEnums.EnumDocTypes = CType(Lst.GetCodex, SystemEnums.EnumDocTypes)
                ' The dialog's last argument seeds the input with the existing custom name. The
                ' edited text comes back through UserStr once the dialog returns True.
                If Softex_Library_Variables_and_Routines.getmsg("تعديل مسمى مستند: " & SharedFunctions.GetDocname(Lst.GetCodex, False), 50, "", SoftexSetupKeys.GetKeyValue(DocType, SoftexSetupKeys.EnumDocumentOption.Document_CustomName)) Then
                    Cursor = Cursors.WaitCursor
                    Try
                        ' Blank or all-space input is ignored and nothing is written, so Modify
                        ' cannot clear a caption; only reset removes it.
                        If Softex_Library_Variables_and_Routines.UserStr.Trim.Length > 0 Then
                            ' The trimmed text is written to the document's custom-name key, the
                            ' same key that reset deletes.
                            SoftexSetupCode.UpdateSoftexKey(SoftexSetupKeys.GetVoucherOption_KeyName(DocType, SoftexSetupKeys.EnumDocumentOption.Document_CustomName), Softex_Library_Variables_and_Routines.UserStr.Trim)
                            ' The cache gets the same trimmed text, so the new name takes effect
                            ' in this session without reloading setup.
                            SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache(SoftexSetupKeys.GetVoucherOption_KeyName(DocType, SoftexSetupKeys.EnumDocumentOption.Document_CustomName), Softex_Library_Variables_and_Routines.UserStr.Trim)
                            Softex_Library_Variables_and_Routines.Msg(MC_SharedTranslation.MC_Translation.InfoMessages.Record_Updated_Successfully_InfoMsg)
                        End If
                    Catch ex As Exception
                        Softex_Library_Variables_and_Routines.LogError(ex.ToString & " ::  @ FrmIndustryLocalization.BtModify_Click")
                        Softex_Library_Variables_and_Routines.Connerror()
                    Finally
                        Cursor = Cursors.Arrow
                    End Try
                End If
            Else
                ' Works like the document branch, but the current value comes from the
                ' localization field's own GetKeyValue, and the prompt title uses Lst's text.
                If Softex_Library_Variables_and_Routines.getmsg("تعديل مسمى : " & Lst.Text, 60, "", Softex_IndustryLocalization_Setup_Class.GetKeyValue(CType(Lst.GetCodex, Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields))) Then
                    Cursor = Cursors.WaitCursor
                    Try
                        If Softex_Library_Variables_and_Routines.UserStr.Trim.Length > 0 Then
                            ' Key names for both the store and the cache come from GetKeyName on
                            ' the same field code, keeping the two in step.
                            SoftexSetupCode.UpdateSoftexKey(Softex_IndustryLocalization_Setup_Class.GetKeyName(CType(Lst.GetCodex, Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields)), Softex_Library_Variables_and_Routines.UserStr.Trim)
                            SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache(Softex_IndustryLocalization_Setup_Class.GetKeyName(CType(Lst.GetCodex, Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields)), Softex_Library_Variables_and_Routines.UserStr.Trim)

                            ' The success message appears only after both writes succeed. An
                            ' exception in either skips it and goes to the logged error path.
                            Softex_Library_Variables_and_Routines.Msg(MC_SharedTranslation.MC_Translation.InfoMessages.Record_Updated_Successfully_InfoMsg)
                        End If
                    Catch ex As Exception
                        Softex_Library_Variables_and_Routines.LogError(ex.ToString & " ::  @ FrmIndustryLocalization.BtModify_Click")
                        Softex_Library_Variables_and_Routines.Connerror()
                    Finally
                        Cursor = Cursors.Arrow
                    End Try
                End If
            End If
        End If
    End Sub
End Class
