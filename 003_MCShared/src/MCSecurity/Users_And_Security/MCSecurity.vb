Imports SoftexEngine

Namespace MCSecurity.Users_And_Security
''' <summary>
''' Both properties return the same checksec(51) result, because MCUsersLogsViewPermissions only
''' forwards to ManageUsersSecurity. Changing the code passed in ManageUsersSecurity therefore
''' changes both checks at once.
''' </summary>
Public Class Security
    Public Shared ReadOnly Property ManageUsersSecurity As Boolean
        Get
            Return checksec(51)
        End Get
    End Property
    Public Shared ReadOnly Property MCUsersLogsViewPermissions As Boolean
        Get
            Return ManageUsersSecurity
        End Get
    End Property
End Class
End Namespace

Namespace MCSecurity.Users_And_Security
''' <summary>
''' Each property calls checksec on every read and nothing is cached in the class, so whatever
''' checksec reports at the moment of access is what the caller gets.
''' </summary>
Public Class Current_User_Permissions
    Public Shared ReadOnly Property ForiegnCurrencies_Enabled As Boolean
        Get
            Return checksec(338)
        End Get
    End Property
    ''' <summary>
    ''' Declared without an access modifier; as a class property that makes it Public, like the
    ''' property above.
    ''' </summary>
    Shared ReadOnly Property ImportDataFromOuterSources_Enabled As Boolean
        Get
            Return checksec(386)
        End Get
    End Property
End Class
End Namespace

Namespace MCSecurity.Users_And_Security
''' <summary>
''' Like the other classes here, this one is a static gate: callers read the property directly
''' without creating an instance, and each read calls checksec again.
''' </summary>
Public Class Reports
    Shared ReadOnly Property IsUserReports_Has_DayLimits As Boolean
        Get
            Return checksec(787)
        End Get
    End Property
End Class
End Namespace

Namespace MCSecurity.EmailsConnectors
''' <summary>
''' All five checks pass the same code 387 to checksec, so view, add, edit, delete and reports are
''' granted or refused together. Giving one action its own rule means giving its method a different
''' code.
''' </summary>
Public Class BasicData
    Public Shared Function Sec_View() As Boolean
        Return checksec(387)
    End Function
    Public Shared Function Sec_AddNew() As Boolean
        Return checksec(387)
    End Function
    Public Shared Function Sec_Edit() As Boolean
        Return checksec(387)
    End Function
    Public Shared Function Sec_Delete() As Boolean
        Return checksec(387)
    End Function
    Public Shared Function Sec_Reports() As Boolean
        Return checksec(387)
    End Function

End Class
End Namespace

Namespace MCSecurity.SalesPlans
''' <summary>
''' Every check returns True without calling checksec, so callers that gate sales plans actions
''' through this class never refuse a user.
''' </summary>
Public Class BasicData
    Public Shared Function Sec_View() As Boolean
        Return True
    End Function
    Public Shared Function Sec_AddNew() As Boolean
        Return True
    End Function
    Public Shared Function Sec_Edit() As Boolean
        Return True
    End Function
    Public Shared Function Sec_Delete() As Boolean
        Return True
    End Function
    Public Shared Function Sec_Reports() As Boolean
        Return True
    End Function

End Class
End Namespace

Namespace MCSecurity.Rental_Contracts_Module
''' <summary>
''' The codes run 699 to 704 in declaration order, one per action, and each is read through the
''' fully qualified Softex_Library_Variables_and_Routines.checksec.
''' </summary>
Public Class BasicData
    Public Shared Function SecView() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(699)
    End Function
    Public Shared Function SecAddNew() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(700)
    End Function
    Public Shared Function SecEditData() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(701)
    End Function
    Public Shared Function SecDeleteItem() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(702)
    End Function
    Public Shared Function SecReportsView() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(703)
    End Function
    Public Shared Function SecManageFiles() As Boolean
        Return Softex_Library_Variables_and_Routines.checksec(704)
    End Function

End Class

End Namespace

Namespace MCSecurity.Etypes
    ''' <summary>
    ''' Codes 46 to 50 cover view, add, edit, delete and reports in that order, while file
    ''' management uses 457. The Etypes_Categories class below forwards to these methods, so a
    ''' change here changes both.
    ''' </summary>
    Public Class BasicData
        Public Shared Function SecView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(46)
        End Function
        Public Shared Function SecAddNew() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(47)
        End Function
        Public Shared Function SecEditData() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(48)
        End Function
        Public Shared Function SecDeleteItem() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(49)
        End Function
        Public Shared Function SecReportsView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(50)
        End Function
        Public Shared Function SecManageFiles() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(457)
        End Function
    End Class
End Namespace
Namespace MCSecurity.Etypes_Categories
    ''' <summary>
    ''' Forwards each check to Etypes.BasicData, so categories share the codes of that class. There
    ''' is no SecManageFiles here, so a caller that needs it for categories has to call the Etypes
    ''' class.
    ''' </summary>
    Public Class BasicData
        Public Shared Function SecView() As Boolean
            Return Etypes.BasicData.SecView()
        End Function
        Public Shared Function SecAddNew() As Boolean
            Return Etypes.BasicData.SecAddNew()
        End Function
        Public Shared Function SecEditData() As Boolean
            Return Etypes.BasicData.SecEditData()
        End Function
        Public Shared Function SecDeleteItem() As Boolean
            Return Etypes.BasicData.SecDeleteItem()
        End Function
        Public Shared Function SecReportsView() As Boolean
            Return Etypes.BasicData.SecReportsView()
        End Function

    End Class
End Namespace


Namespace MCSecurity.POS
    ''' <summary>
    ''' Codes 36 to 40 map to the five standard actions in declaration order.
    ''' </summary>
    Public Class BasicData
        Public Shared Function SecView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(36)
        End Function
        Public Shared Function SecAddNew() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(37)
        End Function
        Public Shared Function SecEditData() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(38)
        End Function
        Public Shared Function SecDeleteItem() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(39)
        End Function
        Public Shared Function SecReportsView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(40)
        End Function
    End Class
End Namespace

Namespace MCSecurity.BankMoves_Transactions
    ''' <summary>
    ''' Add and delete use the adjacent codes 102 and 101, while edit uses 730. The out-voucher
    ''' class below mirrors this with 100, 99 and 731, so in and out vouchers are permitted
    ''' separately for each action.
    ''' </summary>
    Public Class BankIn_Vouchers
        Public Shared ReadOnly Property UserCanAdd As Boolean
            Get
                Return checksec(102)
            End Get
        End Property
        Public Shared ReadOnly Property UserCanDelete As Boolean
            Get
                Return checksec(101)
            End Get
        End Property

        Public Shared ReadOnly Property UserCanEdit As Boolean
            Get
                Return checksec(730)
            End Get
        End Property

    End Class
    ''' <summary>
    ''' A user allowed to add in-vouchers may still be refused here, since every property in this
    ''' class passes a different code from its in-voucher counterpart.
    ''' </summary>
    Public Class BankOut_Vouchers
        Public Shared ReadOnly Property UserCanAdd As Boolean
            Get
                Return checksec(100)
            End Get
        End Property
        Public Shared ReadOnly Property UserCanDelete As Boolean
            Get
                Return checksec(99)
            End Get
        End Property
        Public Shared ReadOnly Property UserCanEdit As Boolean
            Get
                Return checksec(731)
            End Get
        End Property
    End Class
End Namespace

Namespace MCSecurity.BankAccounts
    ''' <summary>
    ''' Exposed as read-only properties rather than functions, so callers read BasicData.SecView
    ''' without parentheses. The codes 94 to 98 run in reverse of the declaration order: view 94,
    ''' reports 95, delete 96, edit 97, add 98.
    ''' </summary>
    Public Class BasicData
        Public Shared ReadOnly Property SecView As Boolean
            Get
                Return checksec(94)
            End Get
        End Property
        Public Shared ReadOnly Property SecAddNew As Boolean
            Get
                Return checksec(98)
            End Get
        End Property
        Public Shared ReadOnly Property SecEdit As Boolean
            Get
                Return checksec(97)
            End Get
        End Property
        Public Shared ReadOnly Property SecDelete As Boolean
            Get
                Return checksec(96)
            End Get
        End Property
        Public Shared ReadOnly Property SecReports As Boolean
            Get
                Return checksec(95)
            End Get
        End Property

        ''' <summary>
        ''' Separate from SecEdit, so a user may edit account details while being refused the start
        ''' balance, or the reverse.
        ''' </summary>
        Public Shared ReadOnly Property SecEditStartBalance As Boolean
            Get
                Return checksec(344)
            End Get

        End Property
        Public Shared ReadOnly Property ManageFiles As Boolean
            Get
                Return checksec(746)
            End Get

        End Property
        ''' <summary>
        ''' Calls checksec through its fully qualified module name, unlike the other properties in
        ''' this class.
        ''' </summary>
        Public Shared ReadOnly Property SetupPayableChecksLayout As Boolean

            Get
                Return Softex_Library_Variables_and_Routines.checksec(747)
            End Get
        End Property

    End Class
End Namespace

Namespace MCSecurity.Industrial_Module_Permissions
    ''' <summary>
    ''' Codes 765 to 769 follow the declaration order of view, add, edit, delete and reports.
    ''' </summary>
    Public Class ItemMoves_ProductionStages_Tracking
        Public Shared Function SecView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(765)
        End Function
        Public Shared Function SecAddNew() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(766)
        End Function
        Public Shared Function SecEditData() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(767)
        End Function
        Public Shared Function SecDeleteItem() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(768)
        End Function
        Public Shared Function SecReportsView() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(769)
        End Function
    End Class

    ''' <summary>
    ''' A single check with code 315, kept apart from the per-screen classes in this namespace.
    ''' </summary>
    Public Class Management_Permissions
        Public Shared Function SecManage_ManufacturingandProductionCosting_MasterPermission() As Boolean
            Return Softex_Library_Variables_and_Routines.checksec(315)
        End Function
    End Class


    ''' <summary>
    ''' The checks sit in a nested BasicData class, so callers write
    ''' Production_Issues_and_Troubleshooting.BasicData.SecView(). Codes 794 to 799 follow the
    ''' declaration order, with file management last at 799.
    ''' </summary>
    Public Class Production_Issues_and_Troubleshooting
        Public Class BasicData
            Public Shared Function SecView() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(794)
            End Function
            Public Shared Function SecAddNew() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(795)
            End Function
            Public Shared Function SecEditData() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(796)
            End Function
            Public Shared Function SecDeleteItem() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(797)
            End Function
            Public Shared Function SecReportsView() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(798)
            End Function
            Public Shared Function SecManageFiles() As Boolean
                Return Softex_Library_Variables_and_Routines.checksec(799)
            End Function

        End Class
    End Class

End Namespace


Namespace MCSecurity.HRSecurity
    ''' <summary>
    ''' HRCC_Definitions is nested inside Basic_Definitions and uses codes 772 to 776.
    ''' HRCC_Monthly_Schedules below continues with 777 to 781. Neither class has a file management
    ''' check.
    ''' </summary>
    Public Class Basic_Definitions
        Public Class HRCC_Definitions
            Public Shared Function SecView() As Boolean
                Return checksec(772)
            End Function
            Public Shared Function SecAddNew() As Boolean
                Return checksec(773)
            End Function
            Public Shared Function SecEditData() As Boolean
                Return checksec(774)
            End Function
            Public Shared Function SecDeleteItem() As Boolean
                Return checksec(775)
            End Function
            Public Shared Function SecReportsView() As Boolean
                Return checksec(776)
            End Function


        End Class

    End Class
    ''' <summary>
    ''' Same five actions as HRCC_Definitions, with codes that continue directly after it, so the
    ''' two screens are permitted independently.
    ''' </summary>
    Public Class HRCC_Monthly_Schedules
        Public Shared Function SecView() As Boolean
            Return checksec(777)
        End Function
        Public Shared Function SecAddNew() As Boolean
            Return checksec(778)
        End Function
        Public Shared Function SecEditData() As Boolean
            Return checksec(779)
        End Function
        Public Shared Function SecDeleteItem() As Boolean
            Return checksec(780)
        End Function
        Public Shared Function SecReportsView() As Boolean
            Return checksec(781)
        End Function
    End Class
End Namespace

Namespace MCSecurity.XML_Integerations

    ''' <summary>
    ''' The nested classes only group the checks by export and import. Each shared function calls
    ''' checksec with its own code, 785 for the export push and 786 for sales invoice import.
    ''' </summary>
    Public Class Timers_and_Crone_Jobs
        Public Class ExportServices

            Public Shared Function Push_ClientsOutstanding_XMLFiles_UserEnabled() As Boolean
                Return checksec(785)
            End Function
        End Class
        Public Class ImportServices
            Public Class StoresVouchers
                Public Shared Function SalesInvoices() As Boolean
                    Return checksec(786)
                End Function

            End Class
        End Class
    End Class
End Namespace


Namespace MCSecurity.Adjustments.SideTypes_Secrutiy
    ''' <summary>
    ''' Debit and credit sides pass different codes, 728 and 729, so fixed assets can be allowed on
    ''' one side of an adjustment and refused on the other.
    ''' </summary>
    Public Class Debit_Accounts
        Public Shared Function FixedAssets_Allowed() As Boolean
            Return checksec(728)
        End Function
    End Class

    Public Class Credit_Accounts
        Public Shared Function FixedAssets_Allowed() As Boolean
            Return checksec(729)
        End Function
    End Class

End Namespace


Namespace MCSecurity.InventoryManagement.Transactions
    Public Class InnerTransfer_Documents_Security
        Public Shared Function Sec_IsAllowedToTransferToOtherBranches() As Boolean
            ' A UserBranchCode of zero or less skips checksec and allows the transfer. Only a user
            ' with a positive branch code, for example 3, is checked against code 674.
            If UserBranchCode <= 0 Then Return True
            Return checksec(674)
        End Function
        ''' <summary>
        ''' Approving and cancelling incoming transfers both pass code 675, so a user who may accept
        ''' transfers from other branches may also cancel them, and the reverse.
        ''' </summary>
        Public Shared Function Sec_IsAllowedToApproveAndAcceptTransferFromOtherBranches() As Boolean
            Return checksec(675)
        End Function
        Public Shared Function Sec_IsAllowedToDisApproveAndCancelTransfersFromOtherBranches() As Boolean
            Return checksec(675)
        End Function

    End Class

    Public Class SalesInvoices
        ''' <summary>
        ''' Reads the per-user add-on value stored under this key name and converts it with Val. Val
        ''' parses leading numeric characters and gives 0 for empty or non-numeric text: "15.5"
        ''' yields 15.5 and "abc" yields 0.
        ''' </summary>
        Public Shared Function MaxDiscountPrecentage_TotalDocument() As Decimal
            Return Val(Global_SoftUsersAddOns.GetUserKeyValue_NoExceptionHandling(Scode, SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumDocumentDiscountPrecentage_SalesInvoice), False))
        End Function
        ''' <summary>
        ''' Same lookup as the document-level limit, but under the item price key, so the two
        ''' percentages are stored and read separately.
        ''' </summary>
        Public Shared Function MaxDiscountPrecentage_ItemPrice() As Decimal
            Return Val(Global_SoftUsersAddOns.GetUserKeyValue_NoExceptionHandling(Scode, SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumItemPriceDiscountPrecentage_SalesInvoice), False))
        End Function
    End Class



    ''' <summary>
    ''' Mirrors SalesInvoices with the inner sales key names, so the two document types keep
    ''' separate discount limits.
    ''' </summary>
    Public Class InnerSales
        Public Shared Function MaxDiscountPrecentage_TotalDocument() As Decimal
            Return Val(Global_SoftUsersAddOns.GetUserKeyValue_NoExceptionHandling(Scode, SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumDocumentDiscountPrecentage_InnerSales), False))
        End Function
        Public Shared Function MaxDiscountPrecentage_ItemPrice() As Decimal
            Return Val(Global_SoftUsersAddOns.GetUserKeyValue_NoExceptionHandling(Scode, SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumItemPriceDiscountPrecentage_InnerSale), False))
        End Function
    End Class

    ''' <summary>
    ''' Code 208 is a single global check, not tied to any one document type in this namespace.
    ''' </summary>
    Public Class Global_Permissions
        Public Shared Function Sec_IsAllowedToSaveTransactions_WithNegativeBalances() As Boolean
            Return checksec(208)
        End Function
    End Class

End Namespace

Namespace MCSecurity.MaintenanceReports.Setup
    ''' <summary>
    ''' The setup codes are 705 for vehicles, 706 for fixed assets and 707 for factories. That order
    ''' differs from the order the classes are declared in.
    ''' </summary>
    Public Class Vehicles_MaintenanceReports_Setup
        Public Shared Function MR_Setup() As Boolean
            Return checksec(705)
        End Function
    End Class
    Public Class Factories_MaintenanceReports_Setup
        Public Shared Function MR_Setup() As Boolean
            Return checksec(707)
        End Function
    End Class
    Public Class FixedAssets_MaintenanceReports_Setup
        Public Shared Function MR_Setup() As Boolean
            Return checksec(706)
        End Function
    End Class

End Namespace

Namespace MCSecurity.MaintenanceReports.Vehicles
    ''' <summary>
    ''' Vehicle reports use codes 708 to 713 in declaration order. Fixed assets follow with 714 to
    ''' 719 and factories with 720 to 725, the same order as the setup codes.
    ''' </summary>
    Public Class MaintenanceReports
        Public Shared Function Sec_View() As Boolean
            Return checksec(708)
        End Function
        Public Shared Function Sec_AddNew() As Boolean
            Return checksec(709)
        End Function
        Public Shared Function Sec_Edit() As Boolean
            Return checksec(710)
        End Function
        Public Shared Function Sec_Delete() As Boolean
            Return checksec(711)
        End Function
        Public Shared Function Sec_Reports() As Boolean
            Return checksec(712)
        End Function
        Public Shared Function Sec_ManageFiles() As Boolean
            Return checksec(713)
        End Function
    End Class
End Namespace

Namespace MCSecurity.MaintenanceReports.Factories
    ''' <summary>
    ''' Factory reports use codes 720 to 725, the last block of the three report classes.
    ''' </summary>
    Public Class MaintenanceReports
        Public Shared Function Sec_View() As Boolean
            Return checksec(720)
        End Function
        Public Shared Function Sec_AddNew() As Boolean
            Return checksec(721)
        End Function
        Public Shared Function Sec_Edit() As Boolean
            Return checksec(722)
        End Function
        Public Shared Function Sec_Delete() As Boolean
            Return checksec(723)
        End Function
        Public Shared Function Sec_Reports() As Boolean
            Return checksec(724)
        End Function
        Public Shared Function Sec_ManageFiles() As Boolean
            Return checksec(725)
        End Function
    End Class
End Namespace

Namespace MCSecurity.MaintenanceReports.FixedAssets
    ''' <summary>
    ''' Fixed asset reports use codes 714 to 719, between the vehicle and factory blocks.
    ''' </summary>
    Public Class MaintenanceReports
        Public Shared Function Sec_View() As Boolean
            Return checksec(714)
        End Function
        Public Shared Function Sec_AddNew() As Boolean
            Return checksec(715)
        End Function
        Public Shared Function Sec_Edit() As Boolean
            Return checksec(716)
        End Function
        Public Shared Function Sec_Delete() As Boolean
            Return checksec(717)
        End Function
        Public Shared Function Sec_Reports() As Boolean
            Return checksec(718)
        End Function
        Public Shared Function Sec_ManageFiles() As Boolean
            Return checksec(719)
        End Function
    End Class
End Namespace

Namespace MCSecurity.Industrial_Module_Permissions.MaintenancePlans
    ''' <summary>
    ''' The checks sit in a nested BasicData class, so callers write
    ''' SecurityPermissions_MaintenancePlan.BasicData. Codes 800 to 805 follow the declaration
    ''' order, ending with file management.
    ''' </summary>
    Public Class SecurityPermissions_MaintenancePlan
        Public Class BasicData
            Public Shared Function SecView() As Boolean
                Return checksec(800)
            End Function
            Public Shared Function SecAddNew() As Boolean
                Return checksec(801)
            End Function
            Public Shared Function SecEditData() As Boolean
                Return checksec(802)
            End Function
            Public Shared Function SecDeleteItem() As Boolean
                Return checksec(803)
            End Function
            Public Shared Function SecReportsView() As Boolean
                Return checksec(804)
            End Function
            Public Shared Function SecManageFiles() As Boolean
                Return checksec(805)
            End Function

        End Class
    End Class
End Namespace
