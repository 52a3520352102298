' Supplies English or Arabic display text for entity types, record statuses, item types and field
' or grid-column captions, chosen by the current Lang value. Many captions first ask
' Softex_IndustryLocalization_Setup_Class.GetKeyValue for a configured override and return it when
' it is not blank. Otherwise they fall back to built-in text for the language, and finally to
' Keyword_Not_Specified when Lang is neither English nor Arabic. Several members forward to one
' another, so one override key can feed many captions: the cost-center and activity keys reach
' entity names and common fields through AccountingTerms, and the batch and part-number keys reach
' item fields, inventory terms and grid columns. The nested classes extend same-named nested
' classes of MC_SharedTranslation.MC_Translation, so callers reach inherited captions and these
' additions through one class path.
Imports SharedClasses.Soft_Shared_SystemForms
Imports MC_Shared.SystemEnums
Imports SharedClasses.Localization_Efficient
Imports SoftexEngine
''' <summary>
''' Every member here is Shared and keeps no state of its own; each call reads Lang afresh, so
''' switching the language changes the very next result and nothing is cached between calls.
''' </summary>
Public Class MC_Translation
    Inherits MC_SharedTranslation.MC_Translation


    ''' <summary>
    ''' Maps an entity type to its plural display name. The text comes from built-in strings, from
    ''' AccountingTerms for cost centers and activities, or from the industry setup for item groups.
    ''' AddInformationPrefix turns the name into an "information about" label, but only for types
    ''' that actually received a translation.
    ''' </summary>
    Public Shared Function GetEntityName_Plural(_EnType As SystemEnums.EnumEntityType, Optional AddInformationPrefix As Boolean = False) As String
        ' The enum's own name is the default result, kept for any type without a case below and
        ' for any Lang other than Arabic or English; the affix check at the end relies on this
        ' default.
        Dim txt As String = _EnType.ToString
        Select Case _EnType
            Case EnumEntityType.Adjustment_vouchers
                ' Each type uses the same inner pattern: Arabic and English assign text, and any
                ' other language leaves txt at the enum name.
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "قيود تسويات"
                    Case Languages.English 'English
                        txt = "Adjustments Vouchers"
                End Select
            ' Same enum as the other cases, written with its full namespace path; it behaves no
            ' differently.
            Case MC_Shared.SystemEnums.EnumEntityType.POS_Sales_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مستندات بيع / شاشات البيع"
                    Case Languages.English 'English
                        txt = "POS Sales Vouchers"
                End Select
            Case EnumEntityType.Drawers_Accounts
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ح. جارى الشركاء"
                    Case Languages.English 'English
                        txt = "Partners and Owners Accounts"
                End Select
            Case EnumEntityType.HR_CostCenters
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مشاريع/مراكز تكلفة"
                    Case Languages.English 'English
                        txt = "HR Projects/Cost Centers"
                End Select
            Case EnumEntityType.Areas
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مناطق"
                    Case Languages.English 'English
                        txt = "Areas"
                End Select
            Case EnumEntityType.Factories
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "محطات إنتاج و تشغيل"
                    Case Languages.English 'English
                        txt = "Production Units"
                End Select
            Case EnumEntityType.Activites_Analysis
                ' Passing True asks AccountingTerms for the plural form, so a configured
                ' Activity_Plural override replaces the built-in name here too.
                txt = AccountingTerms.Activity_Analysis(True)
            Case EnumEntityType.Banks
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "بنوك"
                    Case Languages.English 'English
                        txt = "Bank Accounts"
                End Select
            Case EnumEntityType.Branches
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "فروع/منافذ بيع"
                    Case Languages.English 'English
                        txt = "Branches"
                End Select
            Case EnumEntityType.Cities
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "محافظات"
                    Case Languages.English 'English
                        txt = "Cities"
                End Select
            Case EnumEntityType.Suppliers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "موردين"
                    Case Languages.English 'English
                        txt = "suppliers"
                End Select
            Case EnumEntityType.Clients
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "عملاء"
                    Case Languages.English 'English
                        txt = "Clients"
                End Select
            Case EnumEntityType.ClientsSubscriptions
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إشتراكات عملاء"
                    Case Languages.English 'English
                        txt = "Clients Subscriptions"
                End Select
            Case EnumEntityType.CostCenter
                ' Plural cost-center text also honours the CostCenter_Plural override through
                ' AccountingTerms.
                txt = AccountingTerms.CostCenter(True)
            Case EnumEntityType.Ctypes_Clients
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "تصنيفات عملاء"
                    Case Languages.English 'English
                        txt = "Clients Categories"
                End Select

            Case EnumEntityType.Documents
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مستندات مخزنية"
                    Case Languages.English 'English
                        txt = "Inventory Vouchers"
                End Select
            Case EnumEntityType.Etypes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مصروفات عامة"
                    Case Languages.English 'English
                        txt = "Miscellaneous Expenses"
                End Select
            Case EnumEntityType.Items
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "أصناف"
                    Case Languages.English 'English
                        txt = "Items"
                End Select
            Case EnumEntityType.ITypes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إيرادات عامة"
                    Case Languages.English 'English
                        txt = "Miscellaneous Revenues"
                End Select
            Case EnumEntityType.Safes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ح. نقدية"
                    Case Languages.English 'English
                        txt = "Cash Accounts"
                End Select
            Case EnumEntityType.Stores
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مخازن"
                    Case Languages.English 'English
                        txt = "Warehouses"
                End Select
            Case EnumEntityType.SalesMen
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "موظفين بيع"
                    Case Languages.English 'English
                        txt = "Salesmen"
                End Select
            Case EnumEntityType.Workers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "موظفين"
                    Case Languages.English 'English
                        txt = "Employees"
                End Select
            Case EnumEntityType.MainGroups_Items
                ' Returns straight away instead of assigning txt, so the industry setup's group
                ' name is used as-is and the Information affix below is never applied to item
                ' groups.
                Return Softex_IndustryLocalization_Setup_Class.GetItems_MainGroup_Plural

            Case EnumEntityType.SubGroups_Items
                ' Like main groups, returns early and skips the affix step.
                Return Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Plural

            Case EnumEntityType.Vehicles
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "سيارات/مركبات"
                    Case Languages.English 'English
                        txt = "Vehicles"
                End Select
            Case EnumEntityType.Fixed_Assets
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "أصول ثابتة"
                    Case Languages.English 'English
                        txt = "Fixed Assets"
                End Select
            Case EnumEntityType.SafeMoves_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذون حركة نقدية"
                    Case Languages.English 'English
                        txt = "Cash Vouchers"
                End Select
            Case EnumEntityType.BankMoves_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذون حركة بنكية"
                    Case Languages.English 'English
                        txt = "Bank Vouchers"
                End Select
            Case EnumEntityType.Debitors
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مدينون"
                    Case Languages.English 'English
                        txt = "Debitors"
                End Select
            Case EnumEntityType.Creditors
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "دائنون"
                    Case Languages.English 'English
                        txt = "Creditors"
                End Select
            Case EnumEntityType.RentalContracts
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "عقود إيجار"
                    Case Languages.English 'English
                        txt = "Rental Contracts"
                End Select

            Case EnumEntityType.AccountingBook
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ملفات حسابات ختامية"
                    Case Languages.English 'English
                        txt = "Accounting Books"
                End Select
            Case EnumEntityType.Storage_WareHouseReciepts
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذون إستلام بضائع / حاويات"
                    Case Languages.English 'English
                        txt = "WareHouse Reciepts"
                End Select

        End Select
        ' The affix is added only when txt no longer equals the enum name, so untranslated types
        ' come back bare. Because the comparison is on text, a translation that happens to match
        ' the enum name also gets no affix: for Items in English txt is "Items", equal to the enum
        ' name, so the result stays "Items", while Banks becomes "Bank Accounts Information".
        If AddInformationPrefix = True AndAlso txt <> _EnType.ToString Then
            Select Case Lang
                Case Languages.Arabic 'Arabic
                    ' Arabic puts the information word in front of the name, as Arabic word order
                    ' needs.
                    txt = "بيانات " & txt
                Case Languages.English 'English
                    ' English appends the word, so "Warehouses" becomes "Warehouses Information".
                    txt = txt & " Information"
            End Select
        End If
        Return txt
    End Function

    ''' <summary>
    ''' Singular counterpart of GetEntityName_Plural. It has the same default, delegation and affix
    ''' rules, but uses singular strings and asks AccountingTerms for the singular form.
    ''' </summary>
    Public Shared Function GetEntityName_Single(_EnType As SystemEnums.EnumEntityType, Optional AddInformationPrefix As Boolean = False) As String
        ' Enum name is the fallback result and the reference value for the affix check below.
        Dim txt As String = _EnType.ToString
        Select Case _EnType
            Case EnumEntityType.Adjustment_vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "قيد تسوية"
                    Case Languages.English 'English
                        txt = "Adjustment Voucher"
                End Select
            Case MC_Shared.SystemEnums.EnumEntityType.POS_Sales_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مستند بيع / شاشات البيع"
                    Case Languages.English 'English
                        txt = "POS Sales Voucher"
                End Select
            Case EnumEntityType.HR_CostCenters
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مشروع/مركز تكلفة"
                    Case Languages.English 'English
                        txt = "HR Project/Cost Center"
                End Select
            Case EnumEntityType.Areas
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "منطقة"
                    Case Languages.English 'English
                        txt = "Area"
                End Select
            Case EnumEntityType.Factories
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "محطة إنتاج و تشغيل"
                    Case Languages.English 'English
                        txt = "Production Unit"
                End Select

            Case EnumEntityType.Activites_Analysis
                ' No argument means IsPlural_ is False, so the CostCenter_Single-style singular
                ' override key for activities is the one consulted.
                txt = AccountingTerms.Activity_Analysis
            Case EnumEntityType.Banks
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "بنك"
                    Case Languages.English 'English
                        txt = "Bank"
                End Select
            Case EnumEntityType.Branches
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "فرع/منفذ بيع"
                    Case Languages.English 'English
                        txt = "Branch"
                End Select
            Case EnumEntityType.Cities
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "محافظة"
                    Case Languages.English 'English
                        txt = "City"
                End Select
            Case EnumEntityType.Suppliers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مورد"
                    Case Languages.English 'English
                        txt = "supplier"
                End Select
            Case EnumEntityType.Clients
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "عميل"
                    Case Languages.English 'English
                        txt = "Client"
                End Select
            Case EnumEntityType.ClientsSubscriptions
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إشتراك عميل"
                    Case Languages.English 'English
                        txt = "Client Subscription"
                End Select
            Case EnumEntityType.CostCenter
                ' Singular cost-center text comes from AccountingTerms with its default IsPlural_
                ' of False, so the CostCenter_Single override applies.
                txt = AccountingTerms.CostCenter
            Case EnumEntityType.Ctypes_Clients
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "تصنيف عميل"
                    Case Languages.English 'English
                        txt = "Clients Category"
                End Select
            Case EnumEntityType.Documents
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مستند مخزنى"
                    Case Languages.English 'English
                        txt = "Inventory Voucher"
                End Select
            Case EnumEntityType.Etypes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مصروف عام"
                    Case Languages.English 'English
                        txt = "Miscellaneous Expense"
                End Select
            Case EnumEntityType.Items
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "صنف"
                    Case Languages.English 'English
                        txt = "Item"
                End Select
            Case EnumEntityType.ITypes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إيراد عام"
                    Case Languages.English 'English
                        txt = "Miscellaneous Revenue"
                End Select
            Case EnumEntityType.Safes
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ح. نقدى"
                    Case Languages.English 'English
                        txt = "Cash Account"
                End Select
            Case EnumEntityType.Stores
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "مخزن"
                    Case Languages.English 'English
                        txt = "Warehouse"
                End Select
            Case EnumEntityType.SalesMen
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "موظف بيع"
                    Case Languages.English 'English
                        txt = "Salesman"
                End Select
            Case EnumEntityType.Workers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "موظف"
                    Case Languages.English 'English
                        txt = "Employee"
                End Select
            Case EnumEntityType.MainGroups_Items
                ' Returns early with the same setup getter that GetEntityName_Plural uses, so both
                ' lookups give identical text for main groups and no affix is added.
                Return Softex_IndustryLocalization_Setup_Class.GetItems_MainGroup_Plural

            Case EnumEntityType.SubGroups_Items
                ' Same early return as main groups, sharing the sub-group getter with the plural
                ' lookup.
                Return Softex_IndustryLocalization_Setup_Class.GetItems_SubGroup_Plural
            Case EnumEntityType.Vehicles
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "سيارة/مركبة"
                    Case Languages.English 'English
                        txt = "Vehicle"
                End Select
            Case EnumEntityType.Fixed_Assets
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "أصل ثابت"
                    Case Languages.English 'English
                        txt = "Fixed Asset"
                End Select
            Case EnumEntityType.SafeMoves_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذن حركة نقدية"
                    Case Languages.English 'English
                        txt = "Cash Voucher"
                End Select
            Case EnumEntityType.BankMoves_Vouchers
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذن حركة بنكية"
                    Case Languages.English 'English
                        txt = "Bank Voucher"
                End Select
            Case EnumEntityType.Debitors
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ح. مدين"
                    Case Languages.English 'English
                        txt = "Debitor"
                End Select
            Case EnumEntityType.Creditors
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ح. دائن"
                    Case Languages.English 'English
                        txt = "Creditor"
                End Select
            Case EnumEntityType.RentalContracts
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "عقد إيجار"
                    Case Languages.English 'English
                        txt = "Rental Contract"
                End Select
            Case EnumEntityType.AccountingBook
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "ملف حسابات ختامية"
                    Case Languages.English 'English
                        txt = "Accounting Book"
                End Select
            Case EnumEntityType.Storage_WareHouseReciepts
                Select Case Lang
                    Case Languages.Arabic 'Arabic
                        txt = "إذن إستلام بضائع / حاويات"
                    Case Languages.English 'English
                        txt = "WareHouse Voucher"
                End Select
        End Select
        ' Same rule as in the plural lookup: only text that differs from the enum name gets the
        ' Arabic leading word or the English " Information" suffix.
        If AddInformationPrefix = True AndAlso txt <> _EnType.ToString Then
            Select Case Lang
                Case Languages.Arabic 'Arabic
                    txt = "بيانات " & txt
                Case Languages.English 'English
                    txt = txt & " Information"
            End Select
        End If
        Return txt
    End Function

    ''' <summary>
    ''' Gives the caption for a record-status filter value. The language is chosen first and the
    ''' status second, and there is no configurable override.
    ''' </summary>
    Public Shared Function GetStatusName(ByVal _status As EnumStatus) As String

        Select Case Lang
            Case Languages.English 'English
                ' Each status has fixed English text; ShowAll is captioned as all data rather than
                ' as a status.
                Select Case _status
                    Case EnumStatus.Active
                        Return "Active"
                    Case EnumStatus.Not_Active
                        Return "Not Active"
                    Case EnumStatus.ShowAll
                        Return "All Data"
                    ' A status value outside the three handled ones yields an empty string, not
                    ' the not-specified keyword.
                    Case Else
                        Return ""
                End Select
            Case Languages.Arabic 'Arabic
                Select Case _status
                    Case EnumStatus.Active
                        Return "متاح"
                    Case EnumStatus.Not_Active
                        Return "غير متاح"
                    Case EnumStatus.ShowAll
                        Return "كل البيانات"
                    Case Else
                        Return ""
                End Select
        End Select
        ' Reached only when Lang is neither English nor Arabic, since every branch above returns.
        Return Keyword_Not_Specified()
    End Function

    ''' <summary>
    ''' Extends the inherited "all values" captions with one for the whole user list.
    ''' </summary>
    Public Class AllData_CommonValues
        Inherits MC_SharedTranslation.MC_Translation.AllData_CommonValues

        ''' <summary>
        ''' Fixed text with no override key; an unknown language gets the not-specified keyword.
        ''' </summary>
        Public Shared Function AllSoftUsers() As String
            Select Case Lang
                Case Languages.English
                    Return "All Users"
                Case Languages.Arabic
                    Return "كل المستخدمين"
            End Select
            Return Keyword_Not_Specified()
        End Function
    End Class
    ''' <summary>
    ''' Common field captions. Several of them defer to the industry setup or to AccountingTerms so
    ''' that configured wording appears wherever these fields are shown.
    ''' </summary>
    Public Class Fields_Common_Use
        Inherits MC_SharedTranslation.MC_Translation.Fields_Common_use

        ''' <summary>
        ''' Fixed caption with no override lookup.
        ''' </summary>
        Public Shared Function Detailed_Entries() As String
            Select Case Lang
                Case Languages.English
                    Return "Detailed Entries"
                Case Languages.Arabic
                    Return "القيود التفصيلية"

            End Select
            Return Keyword_Not_Specified()
        End Function

        ''' <summary>
        ''' Caption for the warehouse field: a configured StoreName value wins, otherwise built-in
        ''' text for the language is used.
        ''' </summary>
        Public Shared Function StoreName() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreName)
            ' Trimming only tests for blankness; a whitespace-only value counts as unset, and a
            ' non-blank value is returned untrimmed, exactly as stored.
            If str_.Trim.Length > 0 Then
                Return str_
            End If
            Select Case Lang
                Case Languages.English
                    Return "Warehouse"
                Case Languages.Arabic
                    Return "إسم المخزن"

            End Select
            Return Keyword_Not_Specified()
        End Function

        ''' <summary>
        ''' Forwards to the singular AccountingTerms caption, so this field and the singular
        ''' cost-center entity name always match.
        ''' </summary>
        Public Shared Function CostCenter() As String
            Return AccountingTerms.CostCenter
        End Function

        ''' <summary>
        ''' Forwards to the singular activity caption, keeping this field in step with the entity
        ''' name and its override.
        ''' </summary>
        Public Shared Function ActivityAnalysis() As String
            Return AccountingTerms.Activity_Analysis
        End Function

    End Class

    ''' <summary>
    ''' Item-related captions. The price and part-number captions can be renamed through the
    ''' industry setup, and BatchNo is shared with the inventory grid.
    ''' </summary>
    Public Class Items_Fields
        Inherits MC_SharedTranslation.MC_Translation.Items_Fields
        ''' <summary>
        ''' Names an item type. Only Service and StandardItem have their own text; any other type
        ''' falls through to the generic "others" caption.
        ''' </summary>
        Public Shared Function GetItemTypeName(ByVal _ItemType As ItemType) As String
            Select Case _ItemType
                ' Each inner Select returns only for English or Arabic; for any other Lang it ends
                ' without returning and control moves to the next block.
                Case SystemEnums.ItemType.Service 'صنف خدمى
                    Select Case Lang
                        Case Languages.English
                            Return "Service"
                        Case Languages.Arabic
                            Return "صنف خدمى"
                    End Select
                Case SystemEnums.ItemType.StandardItem 'سلعة
                    Select Case Lang
                        Case Languages.English
                            Return "Product"
                        Case Languages.Arabic
                            Return "سلعة"
                    End Select
            End Select
            ' Reached for item types without their own case, and also for known types when Lang is
            ' unknown; in that second case this block does not match either and the keyword below
            ' is returned.
            Select Case Lang
                Case Languages.English
                    Return "Others"
                Case Languages.Arabic
                    Return "أخرى"
            End Select
            Return Keyword_Not_Specified()
        End Function

        ''' <summary>
        ''' First sell-price caption, overridable through the Items_SellPrice_1 key.
        ''' </summary>
        Public Shared Function SellPrice() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_1)
            If str_.Trim.Length > 0 Then
                Return str_
            End If

            Select Case Lang
                Case Languages.English
                    Return "Sell Price"
                Case Languages.Arabic
                    Return "سعر بيع"
            End Select
            Return Keyword_Not_Specified()
        End Function
        ''' <summary>
        ''' Second price level; it has its own key, Items_SellPrice_2, so each price can be renamed
        ''' on its own.
        ''' </summary>
        Public Shared Function SellPrice2() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_2)
            If str_.Trim.Length > 0 Then
                Return str_
            End If

            Select Case Lang
                Case Languages.English
                    Return "Sell Price 2"
                Case Languages.Arabic
                    Return "سعر بيع 2"
            End Select
            Return Keyword_Not_Specified()
        End Function
        ''' <summary>
        ''' Third price level, keyed on Items_SellPrice_3 with a numbered default.
        ''' </summary>
        Public Shared Function SellPrice3() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_3)
            If str_.Trim.Length > 0 Then
                Return str_
            End If

            Select Case Lang
                Case Languages.English
                    Return "Sell Price 3"
                Case Languages.Arabic
                    Return "سعر بيع 3"
            End Select
            Return Keyword_Not_Specified()
        End Function
        ''' <summary>
        ''' Fourth price level, keyed on Items_SellPrice_4 with a numbered default.
        ''' </summary>
        Public Shared Function SellPrice4() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Items_SellPrice_4)
            If str_.Trim.Length > 0 Then
                Return str_
            End If

            Select Case Lang
                Case Languages.English
                    Return "Sell Price 4"
                Case Languages.Arabic
                    Return "سعر بيع 4"
            End Select
            Return Keyword_Not_Specified()
        End Function

        ''' <summary>
        ''' Forwards to the grid-column batch caption, so item screens and voucher grids share the
        ''' one BatchNo override.
        ''' </summary>
        Public Shared Function BatchNo() As String
            Return InventoryVouchers.GridColumns.BatchNo_ColumnTitle
        End Function
        ''' <summary>
        ''' Part-number caption; it is also used as the voucher grid's part-number column title, so
        ''' one override renames both.
        ''' </summary>
        Public Shared Function PartNo() As String
            Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.items_PartNo_Field)
            If str_.Trim.Length > 0 Then
                Return str_
            End If

            Select Case Lang
                Case Languages.English
                    Return "Part No."
                Case Languages.Arabic
                    Return "رقم القطعة"
            End Select
            Return Keyword_Not_Specified()
        End Function
    End Class


    ''' <summary>
    ''' Inventory-voucher captions, split into grid columns and header fields, each extending the
    ''' matching inherited nested class.
    ''' </summary>
    Public Class InventoryVouchers
        Inherits MC_SharedTranslation.MC_Translation.InventoryVouchers
        ''' <summary>
        ''' Column titles for the voucher item grid. Each one reads its own override key before
        ''' falling back to built-in text.
        ''' </summary>
        Public Class GridColumns
            Inherits MC_SharedTranslation.MC_Translation.InventoryVouchers.GridColumns

            ''' <summary>
            ''' Item remarks column; the override key is ItemRemarks_On_Vouchers.
            ''' </summary>
            Public Shared Function Remarks() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemRemarks_On_Vouchers)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Remarks"
                    Case Languages.Arabic
                        Return "ملاحظات"
                End Select
                Return Keyword_Not_Specified()
            End Function
            ''' <summary>
            ''' Delegates to Items_Fields.PartNo so the grid column and the item field caption never
            ''' diverge.
            ''' </summary>
            Public Shared Function ItemPartNo_ColumnTitle() As String
                Return Items_Fields.PartNo
            End Function
            ''' <summary>
            ''' Second quantity column, defaulting to a units or count caption; its override key is
            ''' Documents_Qty2_ColumnTitle.
            ''' </summary>
            Public Shared Function Qty2_ColumnTitle() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Qty2_ColumnTitle)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Units"
                    Case Languages.Arabic
                        Return "عدد"
                End Select
                Return Keyword_Not_Specified()
            End Function
            ''' <summary>
            ''' Holds the single source for batch-number text. Items_Fields.BatchNo and
            ''' InventoryTerms.BatchNo both call this method, so the BatchNo key controls all three.
            ''' </summary>
            Public Shared Function BatchNo_ColumnTitle() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.BatchNo)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Batch #"
                    Case Languages.Arabic
                        Return "رقم التشغيلة"
                End Select
                Return Keyword_Not_Specified()
            End Function

            ''' <summary>
            ''' Main quantity column; its override key is Documents_Qty_ColumnTitle.
            ''' </summary>
            Public Shared Function Qty_ColumnTitle() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Documents_Qty_ColumnTitle)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Qty"
                    Case Languages.Arabic
                        Return "كمية"
                End Select
                Return Keyword_Not_Specified()
            End Function

            ''' <summary>
            ''' The optional columns read the ItemMoves_OptionalField keys. Until configured they
            ''' show numbered placeholder captions, such as "Optional Column 1" in English.
            ''' </summary>
            Public Shared Function OptionalColumn_1() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField1)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Optional Column 1"
                    Case Languages.Arabic
                        Return "حقل إضافى 1"
                End Select
                Return Keyword_Not_Specified()
            End Function
            ''' <summary>
            ''' Second optional column, keyed on ItemMoves_OptionalField2.
            ''' </summary>
            Public Shared Function OptionalColumn_2() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField2)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Optional Column 2"
                    Case Languages.Arabic
                        Return "حقل إضافى 2"
                End Select
                Return Keyword_Not_Specified()
            End Function
            ''' <summary>
            ''' Third optional column, keyed on ItemMoves_OptionalField3.
            ''' </summary>
            Public Shared Function OptionalColumn_3() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.ItemMoves_OptionalField3)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Optional Column 3"
                    Case Languages.Arabic
                        Return "حقل إضافى 3"
                End Select
                Return Keyword_Not_Specified()
            End Function

        End Class

        ''' <summary>
        ''' Header-field captions for inventory vouchers that name the two warehouses involved in a
        ''' movement.
        ''' </summary>
        Public Class Fields
            Inherits MC_SharedTranslation.MC_Translation.InventoryVouchers.Fields
            ''' <summary>
            ''' Receiving warehouse caption; built-in English calls it the destination, and the
            ''' StoreIn key overrides it.
            ''' </summary>
            Public Shared Function StoreIn() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreIn)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Destination Warehouse"
                    Case Languages.Arabic
                        Return "مخزن الإضافة"
                End Select
                Return Keyword_Not_Specified()
            End Function

            ''' <summary>
            ''' Issuing warehouse caption; built-in English calls it the source, and the StoreOut
            ''' key overrides it.
            ''' </summary>
            Public Shared Function StoreOut() As String
                Dim str_ As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.StoreOut)
                If str_.Trim.Length > 0 Then
                    Return str_
                End If

                Select Case Lang
                    Case Languages.English
                        Return "Source Warehouse"
                    Case Languages.Arabic
                        Return "مخزن الصرف"
                End Select
                Return Keyword_Not_Specified()
            End Function
        End Class


    End Class

    ''' <summary>
    ''' Adds a batch-number term to the inherited inventory terms.
    ''' </summary>
    Public Class InventoryTerms
        Inherits MC_SharedTranslation.MC_Translation.InventoryTerms

        ''' <summary>
        ''' Same result as the grid batch-number title, and it honours the same override.
        ''' </summary>
        Public Shared Function BatchNo() As String
            Return InventoryVouchers.GridColumns.BatchNo_ColumnTitle
        End Function
    End Class


    ''' <summary>
    ''' Accounting term captions. Entity-name lookups and common fields call these methods, so their
    ''' overrides spread to those captions as well.
    ''' </summary>
    Public Class AccountingTerms
        Inherits MC_SharedTranslation.MC_Translation.AccountingTerms
        ''' <summary>
        ''' IsPlural_ selects both the override key (CostCenter_Plural or CostCenter_Single) and the
        ''' built-in wording. Each branch returns when an override is set or when Lang is English or
        ''' Arabic.
        ''' </summary>
        Public Shared Function CostCenter(Optional ByVal IsPlural_ As Boolean = False) As String
            If IsPlural_ = True Then
                ' A plural override is used only for the plural form; a single-form override never
                ' fills in for it, and the reverse holds too.
                Dim str_p As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.CostCenter_Plural)

                If str_p.Trim.Length > 0 Then
                    Return str_p
                End If
                Select Case Lang
                    Case Languages.English
                        Return "Cost Centers"
                    Case Languages.Arabic
                        Return "مراكز تكلفة"
                End Select
            Else
                ' Singular path: the CostCenter_Single override first, then the built-in singular
                ' text.
                Dim str_s As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.CostCenter_Single)

                If str_s.Trim.Length > 0 Then
                    Return str_s
                End If
                Select Case Lang
                    Case Languages.English
                        Return "Cost Center"
                    Case Languages.Arabic
                        Return "مركز تكلفة"
                End Select
            End If

            ' Reached from either branch only when no override is set and Lang is neither English
            ' nor Arabic.
            Return Keyword_Not_Specified()
        End Function
        ''' <summary>
        ''' Mirrors CostCenter with the Activity_Plural and Activity_Single keys.
        ''' GetEntityName_Plural passes True, while GetEntityName_Single and
        ''' Fields_Common_Use.ActivityAnalysis use the singular default.
        ''' </summary>
        Public Shared Function Activity_Analysis(Optional ByVal IsPlural_ As Boolean = False) As String
            If IsPlural_ = True Then
                ' Plural override for activities; the singular key is not consulted as a fallback
                ' here.
                Dim str_p As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Activity_Plural)
                If str_p.Trim.Length > 0 Then
                    Return str_p
                End If
                Select Case Lang
                    Case Languages.English
                        Return "Analysis Activities"
                    Case Languages.Arabic
                        Return "أنشطة تحليلية"
                End Select
            Else
                ' Singular override for activities, used for single-entity names and the common
                ' field caption.
                Dim str_s As String = Softex_IndustryLocalization_Setup_Class.GetKeyValue(Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields.Activity_Single)
                If str_s.Trim.Length > 0 Then
                    Return str_s
                End If
                Select Case Lang
                    Case Languages.English
                        Return "Analysis Activity"
                    Case Languages.Arabic
                        Return "نشاط تحليلى"
                End Select
            End If
            ' Shared fallback for both branches when Lang is unknown and no override applies.
            Return Keyword_Not_Specified()
        End Function


    End Class


End Class
