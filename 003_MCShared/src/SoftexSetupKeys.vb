' Maps typed setup options onto short key names in a shared key/value settings store, and wraps
' that store's read, existence-check, update and delete routines for each group of options. Each
' group builds its key by joining a fixed prefix with the enum member's numeric value ("K", "ACC",
' "CVO", "Adj", "XML", "D…P…" or "uncode"), then passes that name to SoftexSetupCode.GetKeyValue,
' CheckKey, UpdateSoftexKey or DeleteSoftexSetup. Many options are on/off flags that count as
' enabled when CheckKey finds the key, whatever value it holds. Typed helpers add defaults and
' parsing on top, returning built-in values when a key is missing, and two of the writers reload
' the shared setup data after storing. Because enum numbers become part of the stored key names,
' renumbering or reordering enum members changes which stored setting each option reads.
Imports SoftexEngine.Softex_Library_Variables_and_Routines


''' <summary>
''' Every member is Shared and the class keeps no state of its own, so each call goes straight
''' through to the settings-store routines.
''' </summary>
Public Class SoftexSetupKeys


#Region "DocumentPrintOptions"

    '*** No Real Setup Field is attached to these options ***
    Public Shared Function GetVoucherOption_KeyName(ByVal DocType As EnumDocTypes, ByVal VoucherOption As EnumDocumentOption) As String
        ' The & operator turns each enum into its underlying number, so a DocType whose value is 3
        ' with ShowCode (1) gives "D3P1". The "P" separator keeps pairs such as (1, 23) and (12,
        ' 3) from both producing "D123".
        Return "D" & DocType & "P" & VoucherOption
    End Function

    Public Shared Sub UpdateVoucherOption_KeyValue(ByVal DocType_ As EnumDocTypes, ByVal DocumentOption As EnumDocumentOption, ByVal Value_ As String)
        ' Writes only the stored key. Unlike UpdateSoftexSetupKeyValue_WithExceptionHandling, it
        ' does not reload the shared setup data afterwards.
        UpdateSoftexKey(GetVoucherOption_KeyName(DocType_, DocumentOption), Value_)
    End Sub


    ''' <summary>
    ''' Members take their numbers implicitly from 0 up to
    ''' Show_Group3_GroupingHeader_Over_Document_Printing (46). The explicit assignments further
    ''' down rearrange the next block so that every member still gets a distinct number from 0 to
    ''' 97. Those numbers end up inside the "D…P…" key names.
    ''' </summary>
    Enum EnumDocumentOption
        ShowName
        ShowCode
        ShowPartno
        ShowItemMovesRemarks
        ShowRemarkOverrideName
        TotalBeforeSalesTaxes
        SalesTaxesPrecentage
        SalesTaxesAmount
        ShowITem_Remarks_Description
        AutoLoadItemDescriptionIntoRemarks
        Header_TextBlock_content
        Footer_TextBlock_Content
        PrintBankDetails_Option
        StoreName
        SalesAgentName
        HideDocumentName_OnPrinting
        ValidateItemPriceAfterDiscount_MoreThan_ItemBuyPrice
        Disable_SalesTaxes
        ShowLinked_Sales_Purchase_Orders_No_On_Print
        Show_Linked_Items_In_Out_DocNos_On_Print
        ShowUnitColumn_On_Print
        PrintDocument_On_Save
        Allow_ItemSpecificDiscountColumn_BeforeSalesTaxes
        Allow_LinkItems_To_Workers_OnDocuments
        PrintDocument_On_Save_Directly_to_8CM_Printer
        Allow_Conversion_of_Qty2_IntoQty1_Based_On_Volume
        ShowClient_Ctype_OnPrint
        Inventory_Allow_ObligatoryRemarksOnItems_WithinDocuments
        Print_PageNo_Footer
        Print_DateTime_Footer
        Print_UserName_Footer
        ResPOS_FixedServiceAdditionsFees_PRecentage
        ResPOS_MaxAllowedTimeToCancelOrderItems_Minutes
        Show_TotalQty_Column_OnPrint
        Show_RowNumber_OnPrint
        Show_Table_Footer_Totals_Section
        Show_Horizontal_Footer_Totals_Section
        Show_Vertical_Footer_Totals_Section_MainSectionOption
        Show_Vertical_Footer_Totals_Section_Additions
        Show_Vertical_Footer_Totals_Section_Discount
        Show_Vertical_Footer_Totals_Section_SalesTaxes
        Show_Vertical_Footer_Totals_Section_TaxesDiscount
        SHow_Vertical_Footer_Totals_Section_ItemsTotalValue_Including_InLineDiscount
        Show_Vertical_Footer_Totals_ItemsInlineDiscountTotalValue
        Show_MainGroup_GroupingHeader_Over_Document_Printing
        Show_SubGroup_GroupingHeader_Over_Document_Printing
        Show_Group3_GroupingHeader_Over_Document_Printing
        ''' <summary>
        ''' The explicit 51 is followed by a restart at 47. Implicit counting then gives 48, 49 and
        ''' 50 to the next three members, and Show_ClientUserCode_OnDocumentPrint takes 52, so no
        ''' number is used twice.
        ''' </summary>
        Show_GroupingTotals_OverDocument_Printing = 51
        Document_Allow_3_DecimalPlaces_OnDocument_Entry_and_Printing = 47
        Document_Allow_4_DecimalPlaces_OnDocument_Entry_and_Printing
        Show_ClientAddress_OnDocumentPrint
        Show_ClientPhone_OnDocumentPrint
        Show_ClientUserCode_OnDocumentPrint = 52
        Document_Allow_0_DecimalPlaces_OnDocument_Entry_and_Printing
        Document_CustomName
        Print_DocDueDateField
        Show_Client_Financial_Account_Summary
        Show_ClientManualCode_OnDocumentPrint
        Show_ClientPrevBalanceOnPrint
        Show_DocumentDiscount_Precentage
        Enable_Print_Economy_Mode_Save_Ink
        Document_Allow_3_DecimalPlaces_OnPriceFields_Entry_and_Printing
        Document_Allow_4_DecimalPlaces_OnPriceFields_Entry_and_Printing
        Show_CC_Field_OnPrint
        Show_Activity_Field_OnPrint
        Client_OverCredit_Warning_Message
        SalesMan_Field_is_Obligatory_OnVoucher
        HideUnitPriceColumn_OnPrint
        HideQtyColumn_OnPrint
        Linking_To_PurchaseOrSales_Order_IsOptional_UponNoEffectOnInventory
        '' these are Posting Options - no companion fields in  executables : 
        MustSelect_CC = 71
        MustSelect_Activity
        ShowBatchNo_as_FirstColumn_OnDataEntry
        ShowBatchNo_Column_OnDataEntry
        ''' <summary>
        ''' The value 70 fills the gap left between
        ''' Linking_To_PurchaseOrSales_Order_IsOptional_UponNoEffectOnInventory (69) and
        ''' MustSelect_CC (71). The value 75 follows ShowBatchNo_Column_OnDataEntry (74).
        ''' </summary>
        EnableItemMove_C1_Column = 70
        EnableItemMove_C2_Column = 75
        ''' <summary>
        ''' The value 81 is placed ahead of 76 to 80. Those numbers come from
        ''' EnableSearchBy_BatchNo_WithPlusSign and the three implicit members after it, and
        ''' counting then resumes at the explicit 82.
        ''' </summary>
        Validate_Strict_C1C2_Identification_OnItemFile = 81
        EnableSearchBy_BatchNo_WithPlusSign = 76
        Ask_User_ToPrintDocument_With_ItemPhotos
        PrintOption_Document_WithItemPhoto_Show_QTY_in_Seperate_Column
        PrintOption_Document_WithItemPhoto_Show_UnitPrice_in_Seperate_Column
        DisableOptionOn_PurchasingDocs_to_UpdateItemsCostPrice_OnSave
        Purchasing_PreventPurchasingItemsFromSuppliers_NotMarked_as_MainItemSupplier = 82
        '' Importing Options
        XML_Is_ImportVouchers_Enabled
        XML_ImportVouchers_SourceFolderPath_String
        XML_ImportVouchers_SourceFilesPrefix_String
        XML_Default_StoreSerial_forVoucher
        XML_UseItemName_For_Mapping_Instead_of_ItemCode '' pending
        Importing_LC_AllowAdding_Expenses_OnSupplierFinalPurchaseInvoice
        Print_HideExchangeRate_ForForeignCurrencyVouchers
        Enable_OptionalColumn1_OnVoucher
        Enable_OptionalColumn2_OnVoucher
        Enable_OptionalColumn3_OnVoucher
        Enable_LinkingOptionalColumns_OnQtyField_ViaCustomEquation
        Optional_Fields_Qty_Equation
        Enable_Approvals_SequenceOnDocument
        PreventEditOfVoucher_WithAllApprovalsDone
        PreventDeleteOfVoucher_WithAllApprovalsDone
        
    End Enum
    ''' <summary>
    ''' The numbering is implicit from 0, so Posting_FixedAccountCode_SalesTaxes is stored under
    ''' "ACC0" and Posting_FixedAccountCode_SisterCompanies under "ACC22".
    ''' </summary>
    Public Enum EnumGeneralAccountingModuleSetupKeys
        Posting_FixedAccountCode_SalesTaxes
        Posting_FixedAccountCode_Debit_Trading_and_Manufacturing_Taxes
        Posting_FixedAccountCode_Credit_Trading_and_Manufacturing_Taxes
        Posting_FixedAccountCode_Purchasing
        Posting_FixedAccountCode_Purchasing_Returns
        Posting_FixedAccountCode_Supplier_GainedDiscount
        Posting_FixedAccountCode_Service_Cost
        Posting_FixedAccountCode_Bad_Debt
        Posting_FixedAccountCode_Cash_shortage
        Posting_FixedAccountCode_Cash_Surplus
        Posting_FixedAccountCode_Due_expenses
        Posting_FixedAccountCode_Payroll_Loans
        Posting_FixedAccountCode_Sales
        Posting_FixedAccountCode_Sales_return
        Posting_FixedAccountCode_Client_GrantedDiscount
        Posting_FixedAccountCode_Recievables
        Posting_FixedAccountCode_Payables
        Posting_FixedAccountCode_Recievables_under_Collection
        Posting_FixedAccountCode_Cost_of_Sold_Goods
        Posting_FixedAccountCode_Goods_Under_Manufacturing_Process
        Posting_FixedAccountCode_Foreign_Purchases
        Posting_FixedAccountCode_LC_Accounts
        Posting_FixedAccountCode_SisterCompanies
    End Enum
    Public Shared Function GetKeyName_Accounting(ByVal _Key As EnumGeneralAccountingModuleSetupKeys) As String
        ' A different prefix keeps these keys apart from the "K" keys even when the enum numbers
        ' are the same.
        Return "ACC" & _Key
    End Function
    Public Shared Function GetKeyValue_Accounting(ByVal _Key As EnumGeneralAccountingModuleSetupKeys) As String
        Return SoftexSetupCode.GetKeyValue(GetKeyName_Accounting(_Key))
    End Function

    Public Shared Function IfExists_Accounting(ByVal _Key As EnumGeneralAccountingModuleSetupKeys) As Boolean
        Return CheckKey(GetKeyName_Accounting(_Key))
    End Function
    Public Shared Sub UpdateKey_Accounting(ByVal _Key As EnumGeneralAccountingModuleSetupKeys, ByVal _KeyValue As String)
        UpdateSoftexKey(GetKeyName_Accounting(_Key), _KeyValue)
    End Sub
    Public Shared Sub DeleteKey_Accounting(ByVal _Key As EnumGeneralAccountingModuleSetupKeys, ByVal _KeyValue As String)
        ' Only the key name decides what is removed; the key is deleted whatever value it holds.
        DeleteSoftexSetup(GetKeyName_Accounting(_Key))
    End Sub

    ''' <summary>
    ''' Same prefix-plus-number scheme as the accounting keys. Numbering starts at 1, so
    ''' CashOut_MustSelect_CC_For_Expenses is stored under "CVO1".
    ''' </summary>
    Class CashVouchersSettings

        Enum EnumCashVoucherSetting
            CashOut_MustSelect_CC_For_Expenses = 1
            CashOut_MustSelect_Activity_For_Expenses
            CashIn_MustSelect_CC_For_Income
            CashIn_MustSelect_Activity_For_Income
        End Enum
        Shared Function GetKeyName_CashVouchers(ByVal _Key As EnumCashVoucherSetting) As String
            Return "CVO" & _Key
        End Function
        Shared Function GetKeyValue(ByVal _Key As EnumCashVoucherSetting) As String
            Return SoftexSetupCode.GetKeyValue(GetKeyName_CashVouchers(_Key))
        End Function
        Shared Function IfExists(ByVal _Key As EnumCashVoucherSetting) As Boolean
            Return CheckKey(GetKeyName_CashVouchers(_Key))
        End Function
        Shared Sub UpdateKey(ByVal _Key As EnumCashVoucherSetting, ByVal _KeyValue As String)
            UpdateSoftexKey(GetKeyName_CashVouchers(_Key), _KeyValue)
        End Sub
        Shared Sub DeleteKey(ByVal _Key As EnumCashVoucherSetting, ByVal _KeyValue As String)
            DeleteSoftexSetup(GetKeyName_CashVouchers(_Key))
        End Sub

    End Class
    ''' <summary>
    ''' Mirrors CashVouchersSettings with the "Adj" prefix, so
    ''' Adjustments_MustSelect_CC_For_Expenses is stored under "Adj1".
    ''' </summary>
    Class AdjustmentsVouchersSettings

        Enum EnumAdjustmentsVoucherSetting
            Adjustments_MustSelect_CC_For_Expenses = 1
            Adjustments_MustSelect_Activity_For_Expenses
            Adjustments_MustSelect_CC_For_Income
            Adjustments_MustSelect_Activity_For_Income
        End Enum
        Shared Function GetKeyName_AdjustmentsVouchers(ByVal _Key As EnumAdjustmentsVoucherSetting) As String
            Return "Adj" & _Key
        End Function
        Shared Function GetKeyValue(ByVal _Key As EnumAdjustmentsVoucherSetting) As String
            Return SoftexSetupCode.GetKeyValue(GetKeyName_AdjustmentsVouchers(_Key))
        End Function
        Shared Function IfExists(ByVal _Key As EnumAdjustmentsVoucherSetting) As Boolean
            Return CheckKey(GetKeyName_AdjustmentsVouchers(_Key))
        End Function
        Shared Sub UpdateKey(ByVal _Key As EnumAdjustmentsVoucherSetting, ByVal _KeyValue As String)
            UpdateSoftexKey(GetKeyName_AdjustmentsVouchers(_Key), _KeyValue)
        End Sub
        Shared Sub DeleteKey(ByVal _Key As EnumAdjustmentsVoucherSetting, ByVal _KeyValue As String)
            DeleteSoftexSetup(GetKeyName_AdjustmentsVouchers(_Key))
        End Sub

    End Class
#End Region

    '' SoftexSetupKeys : is Ensured To be Separate For each Enterprise SoftexArchive Files
    Enum EnumInventory_Accounting_Mode
        ''' <summary>
        ''' Periodic is 0 and Perpetual is 1, which matches the stored values "0" and "1" that
        ''' InventoryAccountingMode checks for.
        ''' </summary>
        Periodic
        Perpetual
    End Enum

    Enum EnumSoftexKeyType
        UserKey
        Softex_LicenseOptionKey_Softex
    End Enum


    ''' <summary>
    ''' The numbering is implicit from 0 and is turned into "K" keys by GetKeyName.
    ''' ItemsRelations_Functionality is "K0" and System_Default_DateFormat is "K14", so inserting a
    ''' member above an existing one shifts every later key.
    ''' </summary>
    Enum EnumSoftexKeyValue
        ItemsRelations_Functionality
        Allow_Generating_Inventory_Reports_With_Pack_or_Unit
        POS_Electronic_Scale_Starting_String
        POS_Electronic_Scale_Item_Starting_String
        '' BarCoding Services Configurations  : POS / EndlessControl
        Enable_BatchNo_on_POS
        Enable_Client_Select_on_POS
        Enable_Pos_Machine_Local_Debug_Tracing_On_File
        Enable_PosMachine_Continous_Cross_Shifts_Balances
        ShowWeightOnStoresTransInDoc
        ShowWeightOnStoresTransOutDoc
        HR_Attendance_Record_Transaction_Default_Fixed_Text
        Company_Social_Insurance_Government_No
        Allow_SalesAgentChange_OnSalesInvoice
        '' Customization Keys
        Allow_salesAgentChange_OnInnerSales
        System_Default_DateFormat
        All_SalesInvoices_DoesNotAffect_Inventory
        All_InnerSales_DoesNotAffect_Inventory
        Enable_Delivery_Options_On_POS
        Default_AccountingCode_For_POS_Clients
        Default_Delivery_Charge_On_POS
        Inventory_Accounting_Mode
        Allow_Inventory_ItemsPacks_Calculation
        Force_POS_TO_Select_Client
        '' Reports Option
        HR_Maximum_Duration_Per_Execuse_Duration_Minutes
        HR_Maximum_Execuses_Count_Allowed_Per_Month
        '' [ Pending Full Diagnosing..]
        InventoryTransaction_QTY_DecimalPlaces_Precision
        LastBackupTime_FlatMinute
        CalculateSalesCreditLimitOverActualBalances_Pending_Recievables_Included
        Allow_ScalesParsing_WithinBackOffice_Screens
        PreventItemsOut_ToClients_BasedOn_Credit_Limits
        ''' Client Obligatory Fields
        Client_Obligatory_Field_Address
        Client_Obligatory_Field_Phone
        Client_Obligatory_Field_Person
        Client_Obligatory_Field_Area
        Client_Obligatory_Field_Ctype
        Client_Obligatory_Field_SalesMan
        InnerTransfers_ApprovalRequired_ToAdd_Balances_on_StoreIN
        Client_Obligatory_AccountingCode
        ' HR 
        HR_MaxBasicInsurance_Salary
        HR_MaxVariableInsurance_Salary
        POS_Enable_SalesMan_Selection
        POS_Reciept_ItemFontSizeModifier_ValueKey
        POS_Reciept_TotalFontSizeModifier_ValueKey
        Inventory_Allow_ObligatoryRemarksOnItems_WithinDocuments
        Inventory_HideCurrentStockBalance_OnStoreAdjustment_Form
        GPS_DBName
        POS_Restaurants_Service_PrecentageCharge
        '' Sales Policy 
        Allow_salesAgentChange_OnSalesOrder
        POS_Enable_PriceChecker_Access
        Client_Unique_CommercialRegisterationNo
        Client_Unique_TaxesLabelNo
        Client_Unique_Phone
        Client_Unique_Fax
        Client_Unique_Mobile
        HR_DaysForStartupNotifications_Default_30
        HR_SELFSERVICE_WEB_SHOWSALARY_and_PaySlip
        POS_Enable_BuiltIn_TouchScreens_Layout_Controls
        POS_ShowClientFinancialDetailsUponSelection
        HR_EmailNotification_WebPortal_Connector_Integer
        POS_AskUserToselectWorkerOnEachItem
        All_PurchaseInvoices_DoesNotAffect_Inventory
        All_InnerPurchases_DoesNotAffect_Inventory
        SecurityOption_HideDisabled_Menus_FromUser
        EnforceReviseDatePolicies_Inside_AccountingBooks
        '' Inventory 28,Feb,2015 
        Inventory_EnforceUniqueBatchNo_ForItemsIn
        Inventory_AutoGenerate_BatchNo_ForItemsIn
        Inventory_ForceSelectionOfBatchNo_ForItemsOut
        HR_Payroll_Employee_TaxExemption_Per_Year
        '' New BARCODE Options
        BarCode_Enable_C1_C2_Embedding_While_ProcessingCode = 69
        BarCode_C1_C2_EmbeddingMode_Identification_Digits = 68
        BarCode_C1_Fields_BarCode_FixedLenght = 70
        BarCode_C2_Fields_BarCode_FixedLenght
        BarCode_C1_C2_EmbeddingMode_MainItemCode_FixedLenght
        BarCode_C1_C2_EmbeddingMode_ShowMainItemCodeFirst
        HR_ValidateLoansAmount_Against_WorkingDays_to_BlockAdvance_Loans
        HR_Precentage_of_WorkingDays_Allowed_ForLoans_If_ValidationEnabled
        POS_PrintSalesReciept_Twice_AutomaticallyOn_PosScreenSave
        POS_AlwaysRevertBackToOriginalPricePolicy_AfterSave
        POS_MaxNo_Of_Active_PosAccounts_Limit
        POS_DisableEmergencyMode_ForOfflineSales
        POS_Validate_Strict_C1C2_Identification_OnItemFile
        POS_PrintSalesManNameOnReciept
        POS_AppendItemCodeBeforeItemName_OnPrint
        POS_PreventOverWriting_TempReciepts
        POS_AllowItemSearchBy_Contains_On_ItemName

        Limit_Adding_New_Records_ToCurrentYear

        Limit_Adding_New_Records_ToCurrentMonth

        Limit_Adding_New_Records_ToCurrentDay

        HR_HideZeroValueFieldsFrom_PaySlip
        '' Inventory MinStock Validations
        Inventory_MinStock_or_AllOut_Validation_Upon_ItemsRelease
        Inventory_MinQty_Accepted_For_SalesReturn

        '' Ui
        POS_Option_DisableSearchByItemName_OnScreen

        '' Option applies to all vouchers Document no  ( Download / update all Limited to D=5 )
        Enable_CustomDoc_1_OnSystem
        InventoryAccounting_AutoCalculate_AvgBPrice_OnParallelProcess_UponVouchers_Save
        '' Clients REPORTS

        Clients_Reports_ShowOptionalColumnsIn_DetailedStatment_WithItems
        '' To be Enforced on After each LoadData : Added Sep, 24 ,2019

        TimeZone_OffSetHours '' WebAccess module 
        ''CRM / Helpdesk integration: Aug 2022
        Link_CRM_UID_To_MC_Clients_FinancialAccounts
        CRM_Prevent_Adding_Of_Duplicated_EmailAddress_SystemWide_AllDataFiles
        CRM_Prevent_Adding_Of_Duplicated_Mobile_SystemWide_AllDataFiles
        CRM_Prevent_Adding_Of_Duplicated_CompanyName_SystemWide_AllDataFiles
        CRM_Prevent_Adding_Of_Duplicated_ContactPerson_SystemWide_AllDataFiles


    End Enum

#Region "Light Weight Access"

    ' ONLY ON External Systems : Avoid UPGRADES ON CON AND LOADKEY
    '*** there is no DEFAULT Value ***
    Public Shared Function GetKeyValue(ByVal KeyType_ As EnumSoftexKeyValue) As String
        ' Callers that need a fallback check IfExists first, as
        ' Get_HR_StartUp_Reminders_Report_Notifications_Days_Default_30 and MC_DateFormat do.
        Return SoftexSetupCode.GetKeyValue(GetKeyName(KeyType_))
    End Function

    Public Shared Function GetKeyName(ByVal KeyType_ As EnumSoftexKeyValue) As String
        ' Joins "K" with the member's number, so System_Default_DateFormat becomes "K14".
        Return "K" & KeyType_ '' Ensure Short Keys as possible
    End Function
    '*** there is a DEFAULT Value for these ***
    Public Shared Function GetKeyValue(ByVal DocType_ As EnumDocTypes, ByVal PrintOption_ As EnumDocumentOption) As String
        ' Uses the same "D…P…" name as GetVoucherOption_KeyName, so values written by
        ' UpdateVoucherOption_KeyValue are read back here.
        Return SoftexSetupCode.GetKeyValue(GetVoucherOption_KeyName(DocType_, PrintOption_))
    End Function
    Public Shared Function GetKeyValue_ByName(ByVal KeyName_ As String) As String
        ' Escape hatch for keys that have no enum, such as "companyname", "reviseDate" and the
        ' module flags below.
        Return SoftexSetupCode.GetKeyValue(KeyName_)
    End Function
    Public Shared Function IfExists(ByVal Key_ As EnumSoftexKeyValue) As Boolean
        ' True only when the key is present in the store. The stored text is not examined, so a
        ' flag key counts as on even if it holds an empty value.
        Return CheckKey(GetKeyName(Key_))
    End Function
    '*** there is a DEFAULT Value for these ***
    Public Shared Function IfExists(ByVal DocType_ As EnumDocTypes, ByVal PrintOption_ As EnumDocumentOption) As Boolean
        Return IfExists_ByName(GetVoucherOption_KeyName(DocType_, PrintOption_))
    End Function
    Public Shared Function IfExists_ByName(ByVal Keyname_ As String) As Boolean

        ' Every existence check in this class ends up here or in a direct CheckKey call.
        Return CheckKey(Keyname_)

    End Function
#End Region
    Public Shared Function IsAnyCustomVouchersEnabled() As Boolean
        ' Only the first custom-document key is consulted to decide whether any custom vouchers
        ' are enabled.
        Return IfExists(EnumSoftexKeyValue.Enable_CustomDoc_1_OnSystem)
    End Function
    Public Shared Function Get_HR_StartUp_Reminders_Report_Notifications_Days_Default_30() As Integer
        If IfExists(EnumSoftexKeyValue.HR_DaysForStartupNotifications_Default_30) Then
            ' Val reads leading digits and yields 0 for non-numeric text. So a stored "45" gives
            ' 45, "12days" gives 12, and "abc" gives 0 rather than the default of 30.
            Return CInt(Val(GetKeyValue(EnumSoftexKeyValue.HR_DaysForStartupNotifications_Default_30)))
        Else
            Return 30
        End If
    End Function
    '' Select Key Name Format and Default Value
    Public Shared ReadOnly Property IsModuleInstalled_WareHousingModule() As Boolean
        Get
            ' Each module property tests whether a fixed key name is present; the key's value
            ' plays no part.
            Return IfExists_ByName("WHModule")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_BasicCRM_DataLists() As Boolean
        Get
            Return IfExists_ByName("BCRMDL")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_ArchiveSentEmails() As Boolean
        Get
            Return IfExists_ByName("Arch_send_emails")
        End Get
    End Property

    Public Shared ReadOnly Property IsModuleInstalled_EmailNotificationsServices() As Boolean
        Get
            Return IfExists_ByName("EMPL_Module")
        End Get
    End Property

    Public Shared ReadOnly Property ISOnline() As Boolean
        Get
            Return IfExists_ByName("mconline")
        End Get
    End Property
    Public Shared ReadOnly Property IsMiniMarketControl() As Boolean
        Get
            Return IfExists_ByName("minimc")
        End Get
    End Property
    Public Shared ReadOnly Property IsPayrollOnlyAccount() As Boolean
        Get
            Return IfExists_ByName("payrollonly")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_GAccounting() As Boolean
        Get
            Return IfExists_ByName("gaccounting")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_GPS_Employees_Tracking() As Boolean
        Get
            Return IfExists_ByName("gps")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_Importing() As Boolean
        Get
            Return IfExists_ByName("Importing")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_Industrial() As Boolean
        Get
            Return IfExists_ByName("industrial")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_POS() As Boolean
        Get
            Return IfExists_ByName("pos")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_Payroll() As Boolean
        Get
            Return IfExists_ByName("payroll")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_Restaurants() As Boolean
        Get
            Return IfExists_ByName("Restaurants")
        End Get
    End Property

    Public Shared ReadOnly Property IsModuleInstalled_AdvancedSecurityModule() As Boolean
        Get
            Return IfExists_ByName("AdvancedSecurityModule")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_FinancialAnalysis() As Boolean
        Get
            Return IfExists_ByName("FinancialAnalysis")
        End Get
    End Property
    Public Shared ReadOnly Property IsModuleInstalled_OperationModule() As Boolean
        Get
            Return IfExists_ByName("Mnu_operation")
        End Get
    End Property
    Public Shared ReadOnly Property IsAllowDualQty_InventoryModeEnabled() As Boolean
        Get
            ' Dual-quantity mode follows the presence of the "allowdualqty" key only.
            Dim IsAllowBothQty_ As Boolean = IfExists_ByName("allowdualqty")
            Return IsAllowBothQty_
        End Get
    End Property
    Public Shared ReadOnly Property ISModuleInstalled_MCWeb() As Boolean
        Get
            Return IfExists_ByName("MCWeb")
        End Get
    End Property
    Public Shared ReadOnly Property ISModuleInstalled_StudentsManagementSystem() As Boolean
        Get
            Return IfExists_ByName("Std.Mgm")
        End Get
    End Property
    Public Shared ReadOnly Property ISModuleInstalled_SalesRoutesManagement() As Boolean
        Get
            ' Has no key of its own; it reports whatever the operation module key "Mnu_operation"
            ' reports.
            Return IsModuleInstalled_OperationModule
        End Get
    End Property
    Public Shared Function IsModuleInstalled_SalesPlans() As Boolean
        ' Calls CheckKey directly, which is the same check IfExists_ByName performs.
        Return CheckKey("SPModule")
    End Function
    Public Shared Function IsModuleInstalled_CVBank() As Boolean
        Const KeySuffix_ As String = "CVBank"
        Return CheckKey(KeySuffix_)
    End Function
    Shared Property MC_DateFormat() As String
        Get
            ' With the key absent the format falls back to "dd/MM/yyyy"; a stored value is
            ' returned as-is.
            If IfExists(EnumSoftexKeyValue.System_Default_DateFormat) Then
                Return GetKeyValue(EnumSoftexKeyValue.System_Default_DateFormat)
            Else
                Return "dd/MM/yyyy"
            End If

        End Get
        Set(ByVal value As String)
            Dim SoftexDateFormat_ As String
            SoftexDateFormat_ = value '' we need to check for valid entry
            Try
                ' The candidate format is tried by formatting the current time with it and
                ' checking that IsDate can parse the result. Only formats that pass are stored;
                ' others are dropped without any message.
                If IsDate(Now.ToString(SoftexDateFormat_)) Then
                    ' This setter stores the key but does not call LoadSoftexSetupDataToMCShared.
                    UpdateSoftexKey(GetKeyName(SoftexSetupKeys.EnumSoftexKeyValue.System_Default_DateFormat), SoftexDateFormat_)
                End If
            Catch ex As Exception
                ' Format strings that make ToString throw end up here and are logged instead of
                ' being stored.
                LogError(ex.ToString & " :: @Mc_Shared.SoftexSetupKeys.SystemDateFormat" & " , This is a possibility of Bad Default System Date Format")
            End Try
        End Set
    End Property
    Public Shared Function GetReviseDate() As Date
        Dim DefaultDate As Date
        DefaultDate = #1/1/2000#
        ' The fallback is a century earlier than the literal, so any real voucher date falls after
        ' it when no revise date is configured.
        DefaultDate = DefaultDate.AddYears(-100)
        Dim ReviseDate_ As Date = DefaultDate
        If CheckKey("reviseDate") Then
            ' The stored value is read as a number through Val and then turned into a Date by
            ' getdate, the same conversion used for voucher dates below.
            ReviseDate_ = getdate(CInt(Val(GetKeyValue_ByName("reviseDate"))))
        End If
        Return ReviseDate_
    End Function

    Public Shared Function GetUnifiedCodeKeyName(ByVal DocType As EnumDocTypes) As String
        Return "uncode" & DocType
    End Function
    Enum EnumInventoryEvaluationMode
        Avg
        Fifo
    End Enum

    Public Shared Function InventoryEvaluationMode() As EnumInventoryEvaluationMode
        ' LCase makes the match case-insensitive, so "FIFO" and "Fifo" both select Fifo. A missing
        ' key, empty text or any other value falls through to Avg.
        Select Case LCase(GetKeyValue_ByName("d_stock_policy"))
            Case "fifo" : Return EnumInventoryEvaluationMode.Fifo
            Case "avg" : Return EnumInventoryEvaluationMode.Avg
        End Select

        Return EnumInventoryEvaluationMode.Avg ' default mode 
    End Function

    Public Shared Function InventoryAccountingMode() As EnumInventory_Accounting_Mode
        Dim _Accounting_Mode$ = GetKeyValue(EnumSoftexKeyValue.Inventory_Accounting_Mode)

        ' The stored text is compared with numeric cases: "1" selects Perpetual and "0" selects
        ' Periodic. Any other number, such as "2", falls out of the Select and gets the Periodic
        ' default.
        Select Case _Accounting_Mode$

            Case 1 ' Perpetual .. Actual Cost of Goods
                Return EnumInventory_Accounting_Mode.Perpetual

            Case 0 ' Periodic ' .. Estimated Cost of goods
                '' Will Evaluate Closing Inventory using Cost of Goods Model : Closing Inventory * AvgPrice 
                Return EnumInventory_Accounting_Mode.Periodic

        End Select
        '' Set Periodic as Default 
        Return EnumInventory_Accounting_Mode.Periodic
    End Function

    Public Shared Function GetCompanyName() As String
        Return GetKeyValue_ByName("companyname")
    End Function

    Public Shared Function IsDateValidForNewVoucher_BasedOnSystemSettings(ByVal NewVoucherDate_ As Integer) As Boolean
        ' The three limits are independent presence flags, and more than one may be set at the
        ' same time.
        Dim LimitChasingSystemDate_ As Boolean = IfExists(EnumSoftexKeyValue.Limit_Adding_New_Records_ToCurrentDay)
        Dim LimitChasingSystemMonth_ As Boolean = IfExists(EnumSoftexKeyValue.Limit_Adding_New_Records_ToCurrentMonth)
        Dim LimitChasingSystemYear_ As Boolean = IfExists(EnumSoftexKeyValue.Limit_Adding_New_Records_ToCurrentYear)
        ' The server is queried only when at least one limit is set; with none set the date is
        ' accepted straight away.
        If LimitChasingSystemDate_ OrElse LimitChasingSystemMonth_ OrElse LimitChasingSystemYear_ Then
            Using Con As New SqlClient.SqlConnection(GetConStr)
                Using Cmd As New SqlClient.SqlCommand("select dbo.gdatex(getdate())", Con)
                    Try
                        Con.Open()
                        ' The server's current date is taken from dbo.gdatex in the same integer
                        ' form as NewVoucherDate_. That lets it be compared directly and passed
                        ' through getdate.
                        Dim ServerSystemDateString_ As Integer = CInt(Cmd.ExecuteScalar)
                        Con.Close()
                        ' The day limit needs an exact integer match with the server's date.
                        If LimitChasingSystemDate_ AndAlso ServerSystemDateString_ <> NewVoucherDate_ Then Return False ' so don't  allow add/save , or quit the Operation
                        If LimitChasingSystemMonth_ Then ' check if new  voucher date passes as valid date 
                            ' The month limit checks both month and year, so a voucher in the same
                            ' month of a different year is rejected by the year test on the next
                            ' line.
                            If getdate(ServerSystemDateString_).Month <> getdate(NewVoucherDate_).Month Then Return False
                            If getdate(ServerSystemDateString_).Year <> getdate(NewVoucherDate_).Year Then Return False
                        End If
                        If LimitChasingSystemYear_ Then
                            ' The year limit compares only the year, so any day within the
                            ' server's current year passes.
                            If getdate(ServerSystemDateString_).Year <> getdate(NewVoucherDate_).Year Then Return False
                        End If
                        Return True  '' Save cotinues 
                    Catch ex As Exception
                        LogError(ex.ToString & " :: @SoftexSetupKeys.IsDateValidForNewVoucher_BasedOnSystemSettings")
                        ' Any failure, such as no connection or a value that cannot be converted,
                        ' rejects the date so the save is blocked.
                        Return False '' Stop Save , Not sure what Happens : Default
                    End Try
                End Using
            End Using
        End If
        '' Setup does not impose  restrictions , so we execute save
        Return True
    End Function

    Public Shared Sub Get_and_Set_KeySetupValue_ByName(ByVal keyName_ As String, ByVal MaxLenght_ As Integer, ByVal KeyDescription_ As String, ByVal AllowMultiLine_ As Boolean)
        ' Prompts the user with the key's current value prefilled, limited to MaxLenght_
        ' characters, and allows multiple lines when AllowMultiLine_ is set. Nothing is written
        ' unless getmsg returns True.
        If getmsg(MC_SharedTranslation.MC_Translation.Keyword_PleaseEnter & " " & KeyDescription_ & " . . . ", MaxLenght_, "", GetKeyValue_ByName(keyName_), "", AllowMultiLine_) Then
            Try
                ' The entered text is read from UserStr and trimmed before it is stored.
                UpdateSoftexKey(keyName_, UserStr.Trim)
                ' Reloads the shared setup data so that code reading it picks up the new value.
                LoadSoftexSetupDataToMCShared("")
                Msg(MC_SharedTranslation.MC_Translation.Keyword_SettingsUpdatesSuccessfully, "", Nothing, False)
            Catch ex As Exception
                LogError(ex.ToString)
                ' A failed write is logged and also reported to the user through Connerror.
                Connerror("")
            End Try
        End If
    End Sub
    Public Shared Function UpdateSoftexSetupKeyValue_WithExceptionHandling(ByVal Key_ As EnumSoftexKeyValue, ByVal Value_ As String) As Boolean

        Try
            ' Same store-then-reload order as Get_and_Set_KeySetupValue_ByName, but failure is
            ' reported through the return value instead of a message.
            UpdateSoftexKey(GetKeyName(Key_), Value_)
            LoadSoftexSetupDataToMCShared("")
            Return True
        Catch ex As Exception
            LogError(ex.ToString & " :: @Mc_shared.SoftexSetupKeys.UpdateSoftexSetupKeyValue")
            Return False
        End Try

    End Function
    Public Shared Function GetMaxUsers() As Integer
        Dim MaxClients_V = 10
        ' The limit is the length of the stored text, not its numeric value: a stored "1234" gives
        ' 4. With the key absent the limit is 10.
        If CheckKey("MaxU") Then MaxClients_V = CInt(GetKeyValue_ByName("MaxU").ToString.Length)
        Return MaxClients_V
    End Function
    Public Shared Function GetMaxPosUsers() As Integer
        ' Same length-based rule as GetMaxUsers, with its own key and the same fallback of 10.
        If CheckKey("MaxPosU") Then Return CInt(GetKeyValue_ByName("MaxPosU").ToString.Length)
        Return 10 ' default
    End Function
    Enum EnumXMLIntegeration_SetupKeys
        XML_Push_Clients_OutStanding_Publish_Folder
        XML_Push_Clients_OutStanding_Publish_FileName
        XML_Push_Clients_Clients_OutStanding_XML_Template_PerClient
        XML_Push_Clients_ClientID_ParameterName
        XML_Push_Clients_ClientManualCode_ParameterName
        XML_Push_Clients_ClientName_ParameterName
        XML_Push_Clients_ClientOutStandingBalance_ParameterName
        XML_Push_Clients_ClientCreditLimit_ParameterName
        XML_Push_Clients_IsEnabled
        XML_SecondsBetween_Inventory_Vouchers_Import_CroneJob
        XML_SecondsBetween_ClientsOutStanding_Export_CroneJob
        XML_Push_Clients_HideDefault_XML_Header_and_Footer
    End Enum
    Public Shared Function GetKeyName_XML(ByVal Key_ As EnumXMLIntegeration_SetupKeys) As String
        ' XML_SecondsBetween_Inventory_Vouchers_Import_CroneJob is stored under "XML9" and
        ' XML_SecondsBetween_ClientsOutStanding_Export_CroneJob under "XML10".
        Return "XML" & Key_
    End Function
    Public Shared Function GetKeyValue_XML(ByVal Key_ As EnumXMLIntegeration_SetupKeys) As String
        Dim KeyValue_ As String = (SoftexSetupCode.GetKeyValue(GetKeyName_XML(Key_)))
        ' Only the two interval keys are adjusted; every other XML key is returned exactly as
        ' stored.
        Select Case Key_
            Case EnumXMLIntegeration_SetupKeys.XML_SecondsBetween_ClientsOutStanding_Export_CroneJob
                ' Missing, empty or non-numeric text reads as 0 and is raised to "60", and a
                ' stored "45" is raised to "60" too. A stored "120" is returned unchanged as its
                ' original text.
                If CInt(Val(KeyValue_)) < 60 Then
                    Return "60" '' minimum value Shall be One Minute : 60 Seconds
                Else
                    Return KeyValue_
                End If
            Case EnumXMLIntegeration_SetupKeys.XML_SecondsBetween_Inventory_Vouchers_Import_CroneJob
                ' Same floor rule with a 30-second minimum for the import job: a stored "10"
                ' returns "30".
                If CInt(Val(KeyValue_)) < 30 Then
                    Return "30" ''Minimum of Half minute :  30 Seconds
                Else
                    Return KeyValue_
                End If
            Case Else
                Return KeyValue_
        End Select
    End Function
    Public Shared Function IfExists_XML(ByVal Key_ As EnumXMLIntegeration_SetupKeys) As Boolean
        Return CheckKey(GetKeyName_XML(Key_))
    End Function
    Public Shared Sub UpdateKey_XML(ByVal Key_ As EnumXMLIntegeration_SetupKeys, ByVal KeyValue_ As String)
        UpdateSoftexKey(GetKeyName_XML(Key_), KeyValue_)
    End Sub
    Public Shared Sub DeleteKey_XML(ByVal Key_ As EnumXMLIntegeration_SetupKeys, ByVal KeyValue_ As String)
        ' As with the other delete helpers, only the key name is used.
        DeleteSoftexSetup(GetKeyName_XML(Key_))
    End Sub

    Public Shared ReadOnly Property GetLongQueries_CommandTimeOut(ByVal ConStr_ As String) As Integer
        Get
            ' A fixed 600 seconds, taken from no setup key.
            Return 600  '' Default Value : 10 minutes 
        End Get
    End Property

    Public Shared ReadOnly Property GetTimeZone_Offset_Hours() As Integer
        Get
            ' Inside the web environment the offset is always 0, whatever is stored.
            If WebAccess.Working_Under_WebEnvironment Then
                Return 0
            Else
                If IfExists(SoftexSetupKeys.EnumSoftexKeyValue.TimeZone_OffSetHours) Then
                    ' Val followed by CInt turns "3" into 3 and "-2" into -2. Fractions round to
                    ' the nearest even number, so "4.5" gives 4 and "5.5" gives 6.
                    Return CInt(Val(GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.TimeZone_OffSetHours)))
                Else
                    Return 0
                End If
            End If
        End Get
    End Property

End Class
