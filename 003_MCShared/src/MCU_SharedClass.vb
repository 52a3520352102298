''' <summary>
''' Names permission codes: the MCU class inside this module holds one Integer-backed enum whose
''' members each carry a fixed explicit code, so callers can compare or store these numbers without
''' writing them literally.
''' </summary>
Public Module MCU_SharedClass
    Public Class MCU

        ''' <summary>
        ''' The explicit values are the permission codes themselves. They are neither contiguous nor
        ''' sorted (820 follows 828), so don't renumber them or infer ranges.
        ''' </summary>
        Enum EnumMcPermissions_Codes
            ''' <summary>
            ''' With no As clause the enum's underlying type is Integer, so converting a stored code
            ''' such as 13 to this enum gives Items_Edit.
            ''' </summary>
            Suppliers_AddNew = 2
            Suppliers_Reports = 5
            Items_AddNew = 12
            Items_Edit = 13
            Items_Reports = 15
            POS_Reports = 40
            Safes_Reports = 45
            Accounting_PostToAccounting = 340
            CRM_InsideContacts_ViewRecordsOfOther_AccountManagers_Users = 815
            CRM_View_General_Contacts_Reports = 816
            CRM_View_General_Events_Reports = 817
            CRM_General_Contacts_Reports_Export = 818
            CRM_General_Events_Reports_Export = 819
            CRM_General_Contacts_Reports_See_AllFiles = 827
            CRM_General_Events_Reports_See_AllFiles = 828
            CRM_Manage_EventsTypes_SetupScreen = 820

            ''' <summary>
            ''' The locked-item permissions use the seven consecutive codes 829 through 835, just
            ''' after 828, so View is 829 and DeleteFromOtherUsers is 835.
            ''' </summary>
            Clients_LockedItems_View = 829
            Clients_LockedItems_Add = 830
            Clients_LockedItems_Edit_MyItems = 831
            Clients_LockedItems_Edit_FromOtherUsers = 832
            Clients_LockedItems_Delete_MyItems = 833
            Clients_LockedItems_DeleteFromOtherUsers = 834
            Clients_LockedItems_Reports = 835

        End Enum


    End Class
End Module
