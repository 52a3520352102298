' Supplies industry-specific captions (group names, document field titles, colour and size labels)
' from stored setup keys, plus per-session caches for offline mode. Each caption property builds a
' key from an enum value, reads it through SoftexSetupKeys, and falls back to a built-in title
' chosen by Lang when the stored value is blank. Class_MCLocalData lazily loads the custom-field
' templates, document classes and linked logins tables on first access and then serves filtered
' copies from memory. ClearOfflineCache drops those caches and the local key and .dat files, so
' the next property access reloads from the database.
Imports MC_SharedTranslation.MC_Translation
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports System.Xml
Public Class Softex_IndustryLocalization_Setup_Class

    ''' <summary>
    ''' The numeric position of each member is part of the stored key name (see GetKeyName), so
    ''' inserting or reordering members would point existing captions at different saved keys.
    ''' </summary>
    Enum EnumLocalizationFields
        Items_MainGroup_Single  'Enum Index 0
        Items_MainGroup_Plural 'Enum Index 1
        Items_SubGroup_single 'Enum Index 2
        Items_SubGroup_Plural  '3
        Items_Group3_Single  '4
        Items_Group3_Plural  '5
        Documents_Additions_FieldTitle '6
        Documents_Discount_FieldTitle '7
        ItemDiscountColumn_OnVoucher  '8
        ItemMoves_c1_Single  'Moves_ColorsField '9
        ItemMoves_c1_Plural  'Moves_ColorsField '10
        ItemMoves_c2_Single 'MovesL_SizesField 11
        ItemMoves_c2_Plural 'MovesL_SizesField 12
        BatchNo '13
        StoreName '14
        StoreIn '15
        StoreOut '16
        ItemRemarks_On_Vouchers  '17
        items_PartNo_Field '18
        Documents_Qty_ColumnTitle '19
        Documents_Qty2_ColumnTitle '20
        CostCenter_Single '21
        CostCenter_Plural '22
        Activity_Single '23
        Activity_Plural '24
        Items_SellPrice_1 '25
        Items_SellPrice_2 '26
        Items_SellPrice_3 '27
        Items_SellPrice_4 '28
        SalesTaxes_Total_FieldName_OnVoucherFooterPrint '29
        SalesTaxes_ColumnName_WithinVoucher '30
        ItemRowNo_ColumnName_WithinVoucherPrint '31
        ItemMoves_OptionalField1 '32
        ItemMoves_OptionalField2 '33
        ItemMoves_OptionalField3 '34
    End Enum

    ''' <summary>
    ''' Concatenating an enum with &amp; uses its underlying number, so ItemMoves_c1_Single (9)
    ''' gives the key "LF:9".
    ''' </summary>
    Shared Function GetKeyName(Field_ As Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields) As String
        Return "LF:" & Field_
    End Function

    Shared Function GetKeyValue(field_ As Softex_IndustryLocalization_Setup_Class.EnumLocalizationFields) As String
        Return SoftexSetupKeys.GetKeyValue_ByName(GetKeyName(field_))
    End Function

#Region "Items"
    ''' <summary>
    ''' Returns Single Title of Items Main Group
    ''' </summary>
    Public Shared ReadOnly Property GetItems_MainGroup_Single() As String
        Get
            ' A blank or whitespace-only stored value counts as not configured and falls back to
            ' the built-in title. Language 0 and 1 have fixed defaults, and any other Lang value
            ' gets Keyword_Not_Specified().
            Dim Temp = GetKeyValue(EnumLocalizationFields.Items_MainGroup_Single)
            If Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مجموعة رئيسية - تقسيم 1"
                    Case 1
                        Return "Main Group"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    ''' <summary>
    ''' Returns Plural Title of Items Main Groups
    ''' </summary>
    Public Shared ReadOnly Property GetItems_MainGroup_Plural() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.Items_MainGroup_Plural)
            If Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مجموعات رئيسية - تقسيم 1"
                    Case 1
                        Return "Main Groups"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property


    Public Shared ReadOnly Property GetItems_SubGroup_Single() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.Items_SubGroup_single)
            If Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مجموعة فرعية - تقسيم 2"
                    Case 1
                        Return "Sub Group"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Public Shared ReadOnly Property GetItems_SubGroup_Plural() As String
        Get
            'Group 2
            Dim Temp = GetKeyValue(EnumLocalizationFields.Items_SubGroup_Plural)
            If Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مجموعات فرعية - تقسيم 2"
                    Case 1
                        Return "Sub Groups"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Shared ReadOnly Property GetDocuments_Additions_FieldTitle() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.Documents_Additions_FieldTitle)
            ' From here on, a Nothing value is also treated as not configured; the checks above
            ' only test for a blank string.
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "إضافات"
                    Case 1
                        Return "Additions"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Shared ReadOnly Property GetDocuments_Discount_FieldTitle() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.Documents_Discount_FieldTitle)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "خصومات"
                    Case 1
                        Return "Discount"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property


    Shared ReadOnly Property Get_ItemDiscount_ColumnHeader() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.ItemDiscountColumn_OnVoucher)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "خصم تجارى"
                    Case 1
                        Return "Item Discount"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Shared ReadOnly Property Get_ItemMoves_C1_Single() As String

        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.ItemMoves_c1_Single)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "لون"
                    Case 1
                        Return "color"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property


    Shared ReadOnly Property Get_ItemMoves_C1_Plural() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.ItemMoves_c1_Plural)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "ألوان"
                    Case 1
                        Return "colors"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Shared ReadOnly Property Get_ItemMoves_C2_Single() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.ItemMoves_c2_Single)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مقاس"
                    Case 1
                        Return "Size"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property

    Shared ReadOnly Property Get_ItemMoves_C2_Plural() As String
        Get
            Dim Temp = GetKeyValue(EnumLocalizationFields.ItemMoves_c2_Plural)
            If IsNothing(Temp) OrElse Temp.Trim.Length = 0 Then
                Select Case Lang
                    Case 0
                        Return "مقاسات"
                    Case 1
                        Return "Sizes"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End If
            Return Temp
        End Get
    End Property


#End Region


End Class

#Region "OfflineMode"

''' <summary>
''' Holds the cached tables per instance, so two instances load and clear their caches
''' independently.
''' </summary>
Public Class Class_MCLocalData

    ''' <summary>
    ''' The DocClasses Table for this session, this table shouldn't be changed (important if we support it in next versions)
    ''' </summary>
    Dim Global_DocClasses As DataTable = Nothing
    ''' <summary>
    ''' The CustomFieldsTemplate Table in DB
    ''' </summary>
    Dim Global_CustomFieldsTemplates As DataTable = Nothing

    Dim ConnStr As String
    Dim DBName As String
    ''' <summary>
    ''' The connection string and database name are only stored here; the loaders called below take
    ''' no arguments from this class.
    ''' </summary>
    Public Sub New(ConnStr_ As String, DBName_ As String)
        ConnStr = ConnStr_
        DBName = DBName_
    End Sub
    ''' <summary>
    ''' Return Global Available Custom Fields Templates for the given Entity Type and Category
    ''' </summary>
    ''' <param name="_LoadFromDB">If _LoadFromDB is False then the cached table is used if Not Nothing and no need to go to DB, If _LoadFromDB is True, Then Get Data from DB Unconditionally</param>
    Default Public ReadOnly Property GetGlobalCustomFieldsTemplates(ByVal _EntityType As Integer, ByVal _Category As Integer, Optional _LoadFromDB As Boolean = False) As DataTable

        Get
            ' The table loads on first use or when forced, and later calls filter the same cached
            ' table. Either side of the Or being True triggers a reload.
            If IsNothing(Global_CustomFieldsTemplates) Or _LoadFromDB Then
                Global_CustomFieldsTemplates = GetCustomFieldsTemplatesTBL()
            End If

            ' For _EntityType 3 and _Category 5, the filter is "entitytype=3 and [category]=5",
            ' sorted by name. ToTable returns a new table, so callers can change the result
            ' without touching the cache.
            Using DV_CustomFieldTemplates = New DataView(Global_CustomFieldsTemplates, "entitytype=" & _EntityType & " and " + "[category]=" & _Category, "name", DataViewRowState.CurrentRows)
                Return DV_CustomFieldTemplates.ToTable()
            End Using

        End Get
    End Property
    ''' <summary>
    ''' Loading DocClasses and return the Needed DocClassees for the required Document Type
    ''' </summary>
    ''' <remarks>This should be called after Startup if Operating on Offline Mode</remarks>
    Public ReadOnly Property GetGlobalDocClasses(ByVal _DocClassType As DocClasses_DAO.EnumDocClassesCategories, Optional _LoadFromDB As Boolean = False) As DataTable

        Get
            If IsNothing(Global_DocClasses) Or _LoadFromDB Then
                Global_DocClasses = GetDocClassesTbl()
            End If
            ' ShowAll gives an empty filter, so every cached row is returned. Any other category
            ' filters on its numeric value, for example "doctype=2".
            Dim DocTypeFilter As String = IIf(_DocClassType = DocClasses_DAO.EnumDocClassesCategories.ShowAll, "", "doctype=" & _DocClassType)
            Using DV_Sessions = New DataView(Global_DocClasses, DocTypeFilter, "name", DataViewRowState.CurrentRows)
                Return DV_Sessions.ToTable()
            End Using

        End Get
    End Property


    ''' <summary>
    ''' Clearing the three fields makes the next access of each property reload from its loader. A
    ''' failure part-way is only logged, so steps already done stay done.
    ''' </summary>
    Public Sub ClearOfflineCache(Optional SilentAction As Boolean = False)
        Try
            Global_CustomFieldsTemplates = Nothing
            Global_DocClasses = Nothing
            TBlSoftexSysLogins = Nothing

            If System.IO.File.Exists(System.Windows.Forms.Application.StartupPath + "\keysfile.xml") Then
                System.IO.File.Delete(System.Windows.Forms.Application.StartupPath + "\keysfile.xml")
            End If

            ' Kill raises an error when no file matches the pattern, so it is only called after
            ' GetFiles finds at least one .dat file.
            If System.IO.Directory.GetFiles(Application.StartupPath(), "*.dat").Length > 0 Then
                Kill(Application.StartupPath & "\*.dat")
            End If
            If Not SilentAction Then
                Msg("تمت عمليه إعاده التحميل بنجاح . . . ", "", Nothing, False)
            End If
        Catch ex As Exception
            LogError(ex.ToString + " :: @Class_MCLocalData.ClearOfflineCache")
        End Try
    End Sub


    ''' <summary>
    ''' The same key in settings.xml is read and written for every caller, because no user code is
    ''' part of the key.
    ''' </summary>
    Shared ActiveLanguage_XMLKeyName As String = "Lang_id"
    ''' <summary>
    ''' Get and Set the Last Interface Language for Selected User (based on it's Username)
    ''' </summary>
    Public Shared Property CurrentUser_LastSelected_InterfaceLanguage_From_Settings_XML As Integer
        Get
            ' Val turns an empty or non-numeric reading into 0, which is also the first value the
            ' caption properties above handle.
            Return Val(SoftexEngine.xmlSettings.ReadXML("settings.xml", ActiveLanguage_XMLKeyName))
        End Get
        Set(value As Integer)
            SoftexEngine.xmlSettings.WriteXML("settings.xml", ActiveLanguage_XMLKeyName, value)
        End Set
    End Property


#Region "Softex_SysLogins"
    ''' <summary>
    ''' Filled by whichever user code first reaches the property below. A later call with a
    ''' different UserCode_ still gets that first user's table unless ForceReload_ is True or
    ''' ClearOfflineCache has run.
    ''' </summary>
    Dim TBlSoftexSysLogins As DataTable
    Public ReadOnly Property GetSoftexSysLogins_Linked_MC_Accounts(UserCode_ As Integer, Optional ForceReload_ As Boolean = False) As DataTable
        Get
            If IsNothing(TBlSoftexSysLogins) Or ForceReload_ Then
                TBlSoftexSysLogins = GetSoftexSysLogins(UserCode_)
            End If
            Return TBlSoftexSysLogins
        End Get
    End Property

    ''' <summary>
    ''' Uses the cached logins table without forcing a reload, and returns True once at least one
    ''' linked account row exists.
    ''' </summary>
    Public ReadOnly Property IsMultiMCAccountsEnabled_SoftexSysLoginsFeatures(UserCode_ As Integer) As Boolean
        Get
            If GetSoftexSysLogins_Linked_MC_Accounts(UserCode_, False).Rows.Count = 0 Then
                Return False
            End If
            Return True
        End Get
    End Property

    Public ReadOnly Property GetQuick_MCAccountDetails_softexSysLogin(MCAccountID_ As Integer, Scode_ As Integer) As SoftexSysLogin_QuickInfo
        Get
            ' Looks up the account by its serial in the cached logins for Scode_, for example
            ' filter "serial=12". Only the first match is used.
            Using DV_Sessions = New DataView(GetSoftexSysLogins_Linked_MC_Accounts(Scode_), "serial=" & MCAccountID_, "", DataViewRowState.CurrentRows)
                If DV_Sessions.Count > 0 Then
                    Return New SoftexSysLogin_QuickInfo(0, DV_Sessions(0)("server"), DV_Sessions(0)("dbname"), DV_Sessions(0)("uname"), DV_Sessions(0)("upassword"), DV_Sessions(0)("Name"))
                Else
                    ' A missing account still yields an object rather than Nothing, with empty
                    ' connection fields and an explanatory account name. In both branches
                    ' MCAccSerial is set to 0 rather than the requested id.
                    Return New SoftexSysLogin_QuickInfo(0, "", "", "", "", "Account Not Found in Cache")
                End If
            End Using

        End Get
    End Property
    ''' <summary>
    ''' Plain holder for one linked account's connection details. It has no behaviour beyond the
    ''' constructor that fills every field.
    ''' </summary>
    Public Class SoftexSysLogin_QuickInfo

        Public AccServerIP As String
        Public AccDBName As String
        Public AccUserName As String
        Public AccUserPassword As String
        Public MCAccSerial As Integer
        Public AccountName As String

        Public Sub New(MCAccSerial_ As Integer, ServerIP_ As String, DBName_ As String, AccUserName_ As String, AccPassword_ As String, AccountName_ As String)
            MCAccSerial = MCAccSerial_
            AccServerIP = ServerIP_
            AccDBName = DBName_
            AccUserName = AccUserName_
            AccUserPassword = AccPassword_
            AccountName = AccountName_
        End Sub
    End Class

#End Region

End Class
#End Region
