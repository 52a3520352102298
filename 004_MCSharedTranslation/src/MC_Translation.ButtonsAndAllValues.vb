' Supplies the display text for buttons, check boxes, "all" filter entries and validation messages
' in three languages, picked at call time from the current value of Lang. Every function has the
' same shape: a Select Case on Lang where 1 returns English, 0 returns Arabic, 3 returns French,
' and any other value returns whatever Keyword_Not_Specified() gives. Nothing is cached, so
' changing Lang between calls changes the very next result with no reset step. The nested classes
' only group the strings by where they are shown; none holds state and none calls another, so no
' call order is required.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class MC_Translation

    Partial Public Class ButtonFaces

#Region "Common Button Titles"
        ''' <summary>
        ''' Shared, so a form can label a control with ButtonFaces.Settings() without creating an
        ''' instance. With Lang = 3 the result is "Réglages"; with Lang = 2 or -1 no Case matches
        ''' and the Case Else branch returns Keyword_Not_Specified().
        ''' </summary>
        Public Shared Function Settings() As String
            ' Lang is read afresh on every call, so the caption reflects the language in force
            ' when the text is fetched. A control captioned before Lang changes keeps the old text
            ' until this function is called again and its result reassigned.
            Select Case Lang
                Case 1 : Return "Settings"
                Case 0 : Return "إعدادات"
                Case 3 : Return "Réglages"
                ' This Case Else fallback is repeated in every function of the file. Supporting a
                ' fourth language means adding a Case to each function; any function left without
                ' one shows the not-specified keyword for that language.
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same mapping as Settings; with Lang = 0 the Arabic caption is returned, with Lang = 1
        ''' "Print Setup". Each function is independent, so adding or removing one affects no other
        ''' caption.
        ''' </summary>
        Public Shared Function PrintSetup() As String
            Select Case Lang
                Case 1 : Return "Print Setup"
                Case 0 : Return "إعدادات طباعة"
                Case 3 : Return "Réglages d'impression"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' ConfirmSelection and CancelSelection below share the same three languages. If only one
        ''' of the pair gains a new language case, a screen showing both would mix languages.
        ''' </summary>
        Public Shared Function ConfirmSelection() As String
            Select Case Lang
                Case 1 : Return "Confirm Selection"
                Case 0 : Return "تأكيد الإختيار"
                Case 3 : Return "Confirmer le choix"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function CancelSelection() As String
            Select Case Lang
                Case 1 : Return "Cancel Selection"
                Case 0 : Return "إلغاء الإختيار"
                Case 3 : Return "Décocher le choix"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The trailing space in each language is part of the value so a caller can append a word
        ''' directly: with Lang = 1, Keyword_Report_Space() &amp; "Summary" gives "Report Summary".
        ''' Trimming the space would run the two words together.
        ''' </summary>
        Public Shared Function Keyword_Report_Space() As String
            Select Case Lang
                Case 1 : Return "Report "
                ' Arabic is displayed right to left, but the space is still stored at the logical
                ' end of the string, which is where appended text follows, so concatenation works
                ' the same as for English.
                Case 0 : Return "تقرير "
                Case 3 : Return "Rapport "
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Unlike the functions ending in _Space, this returns the bare word with no trailing
        ''' space, so any text appended to it needs its own separator.
        ''' </summary>
        Public Shared Function Add_Short_Keyword() As String
            Select Case Lang
                Case 1 : Return "Add"
                Case 0 : Return "إضافة"
                Case 3 : Return "Ajouter"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' A fixed phrase per language rather than a keyword built by concatenation, so word order
        ''' stays correct in each language without help from the caller.
        ''' </summary>
        Public Shared Function LinkPaymentOnVoucher() As String
            Select Case Lang
                Case 1 : Return "Link Payment to existing Voucher"
                Case 0 : Return "ربط السداد على مستند حالى"
                Case 3 : Return "Lien Paiement au Bon existant"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function CopyVoucherDetails() As String
            Select Case Lang
                Case 1 : Return "Copy Voucher Details"
                Case 0 : Return "نقل بيانات المستند"
                Case 3 : Return "Détails du bon de copie"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function SelectItem() As String
            Select Case Lang
                Case 1 : Return "Select Item"
                Case 0 : Return "إختيار صنف محدد"
                Case 3 : Return "Sélectionnez le produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function SelectItemTreeGroup() As String
            Select Case Lang
                Case 1 : Return "Select Item Tree Classification"
                Case 0 : Return "إختيار تقسيم شجرى للأصناف"
                Case 3 : Return "Sélectionner l'arborescence des produits"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Follows the trailing-space rule: with Lang = 3 it returns "Payer ", so "Payer " &amp; a
        ''' name yields exactly one space between the words.
        ''' </summary>
        Public Shared Function Pay_Keyword_Space() As String
            Select Case Lang
                Case 1 : Return "Pay "
                Case 0 : Return "سداد "
                Case 3 : Return "Payer "
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Only the caption text is produced; nothing in this file reads or sets the checked state
        ''' of any control.
        ''' </summary>
        Public Shared Function ForeignCurrency_CheckBox() As String
            Select Case Lang
                Case 1 : Return "Foreign Currency"
                Case 0 : Return "عملة أجنبية"
                Case 3 : Return "Monnaie étrangère"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' With Lang = 1 the result is "Select Transaction Voucher"; the Arabic and French strings
        ''' are whole phrases and do not depend on any other function here.
        ''' </summary>
        Public Shared Function SelectTransVoucher() As String
            Select Case Lang
                Case 1 : Return "Select Transaction Voucher"
                Case 0 : Return "إختيار مستند الحركة"
                Case 3 : Return "Sélectionnez transaction de bon"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AddEntry() As String
            Select Case Lang
                Case 1 : Return "Add Entry"
                Case 0 : Return "إضافة القيد"
                Case 3 : Return "Ajouter une entrée"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Like the other check box captions, the returned string is used as it is; the behaviour
        ''' the caption describes is not implemented in this file.
        ''' </summary>
        Public Shared Function Print_Voucher_On_Save_CheckBox() As String
            Select Case Lang
                Case 1 : Return "Auto Print Voucher On Save"
                Case 0 : Return "طباعة الإذن عند الحفظ"
                Case 3 : Return "Auto Imprimer bon sur enregistrer"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Short one-word captions such as Apply, Show and Find carry no trailing space and are
        ''' complete captions, not prefixes.
        ''' </summary>
        Public Shared Function Apply() As String
            Select Case Lang
                Case 1 : Return "Apply"
                Case 0 : Return "تطبيق"
                Case 3 : Return "Appliquer"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Show() As String
            Select Case Lang
                Case 1 : Return "Show"
                Case 0 : Return "عرض"
                Case 3 : Return "Montrer"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Find and Find_Code are separate entries with no shared text, so editing one wording
        ''' leaves the other unchanged.
        ''' </summary>
        Public Shared Function Find() As String
            Select Case Lang
                Case 1 : Return "Find"
                Case 0 : Return "بحث"
                Case 3 : Return "Trouver"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Find_Code() As String
            Select Case Lang
                Case 1 : Return "Find Code"
                Case 0 : Return "بحث بالكود"
                Case 3 : Return "Trouver par code"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns a full phrase in each language; with Lang = 0 the Arabic text is returned, any
        ''' unlisted Lang value gives the not-specified keyword.
        ''' </summary>
        Public Shared Function Add_Multiple_New_Accounts() As String
            Select Case Lang
                Case 1 : Return "Add Multiple New Accounts"
                Case 0 : Return "إضافة مجموعة حسابات جديدة"
                Case 3 : Return "Ajouter plusieurs nouveaux comptes"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function SelectSalesMan() As String
            Select Case Lang
                Case 1 : Return "Select Salesman"
                Case 0 : Return "إختيار موظف المبيعات"
                Case 3 : Return "Sélectionner un vendeur"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function SelectArea() As String
            Select Case Lang
                Case 1 : Return "Select Area"
                Case 0 : Return "إختيار المنطقة"
                Case 3 : Return "Sélectionner une zone"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English and French strings name a category while the function itself takes no
        ''' argument, so the text is the same wherever it is used.
        ''' </summary>
        Public Shared Function SelectCtype() As String
            Select Case Lang
                Case 1 : Return "Select Category"
                Case 0 : Return "إختيار تقسيم العميل"
                Case 3 : Return "Sélectionner une catégorie"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' AddCustomFields and RemoveAllCustomFields below are independent lookups; each must be
        ''' updated separately if a language's wording changes.
        ''' </summary>
        Public Shared Function AddCustomFields() As String
            Select Case Lang
                Case 1 : Return "Add Info. Fields"
                Case 0 : Return "إضافة حقول البيانات"
                Case 3 : Return "Ajouter Info. Des champs"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function RemoveAllCustomFields() As String
            Select Case Lang
                Case 1 : Return "Remove All Fields"
                Case 0 : Return "حذف كل حقول البيانات"
                Case 3 : Return "Supprimer tous les champs"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns only caption text; no mail is composed or sent by this function.
        ''' </summary>
        Public Shared Function SendEmail() As String
            Select Case Lang
                Case 1 : Return "Send Email"
                Case 0 : Return "إرسال"
                Case 3 : Return "Envoyer un email"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function EditCostCenter_and_Activity() As String
            Select Case Lang
                Case 1 : Return "Change Cost Center and Activity Fields"
                Case 0 : Return "تعديل مركز التكلفة و النشاط"
                Case 3 : Return "Modification du centre de coûts et l'activité champs"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' View, Edit and Delete transaction captions follow the same Lang mapping, so with Lang =
        ''' 3 all three return French text together.
        ''' </summary>
        Public Shared Function ViewTransaction() As String
            Select Case Lang
                Case 1 : Return "View Transaction Details"
                Case 0 : Return "مشاهدة الحركة"
                Case 3 : Return "Afficher les détails de la transaction"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function EditTransaction() As String
            Select Case Lang
                Case 1 : Return "Edit Transactions"
                Case 0 : Return "تعديل الحركة"
                Case 3 : Return "Modifier les transactions"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function DeleteTransaction() As String
            Select Case Lang
                Case 1 : Return "Delete Transaction"
                Case 0 : Return "حذف الحركة"
                Case 3 : Return "Supprimer la transaction"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Prefix with a trailing space: with Lang = 1, Edit_Keyword_Space() &amp; "Voucher" gives
        ''' "Edit Voucher", the same text EditVoucher() returns. With Lang = 3 the two differ, since
        ''' the fixed caption is "Modifier le bon".
        ''' </summary>
        Public Shared Function Edit_Keyword_Space() As String
            Select Case Lang
                Case 1 : Return "Edit "
                Case 0 : Return "تعديل "
                Case 3 : Return "Modifier "
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same convention: with Lang = 1, Delete_Keyword_Space() &amp; "Voucher" equals
        ''' DeleteVoucher(), "Delete Voucher"; with Lang = 3 the prefix gives "Supprimer Voucher"
        ''' while DeleteVoucher() gives "Supprimer le bon".
        ''' </summary>
        Public Shared Function Delete_Keyword_Space() As String
            Select Case Lang
                Case 1 : Return "Delete "
                Case 0 : Return "حذف "
                Case 3 : Return "Supprimer "
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns a label only; the number range itself is neither stored nor checked here.
        ''' </summary>
        Public Shared Function AllowedRangeOfNumbers() As String
            Select Case Lang
                Case 1 : Return "Allowed No. Range"
                Case 0 : Return "تحديد الأرقام من"
                Case 3 : Return "Autorisé plage de numéros"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Check box caption with a full sentence per language; with Lang = 1 the text is "Allow
        ''' Transactions with Foreign Currency".
        ''' </summary>
        Public Shared Function AllowMultipleCurrencyTransactions_CheckBox() As String
            Select Case Lang
                Case 1 : Return "Allow Transactions with Foreign Currency"
                Case 0 : Return "التعامل بأكثر من عملة"
                Case 3 : Return "Autoriser les transactions avec des devises étrangères"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' ExpandAll and CollapseAll are separate lookups; the tree expanding or collapsing is not
        ''' done here, only the caption text is supplied.
        ''' </summary>
        Public Shared Function ExpandAll() As String
            Select Case Lang
                Case 1 : Return "Expand All Tree Nodes"
                Case 0 : Return "فتح كل حسابات الشجرة"
                Case 3 : Return "Ouvert tous les comptes d'arbres"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function CollapseAll() As String
            Select Case Lang
                Case 1 : Return "Collapse All"
                Case 0 : Return "إغلاق كل حسابات الشجرة"
                Case 3 : Return "Réduire tout"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function



        ''' <summary>
        ''' The voucher trio EditVoucher, DeleteVoucher and ViewVoucher are fixed phrases, an
        ''' alternative to building them from the _Keyword_Space prefixes, and they keep correct
        ''' word order in French.
        ''' </summary>
        Public Shared Function EditVoucher() As String
            Select Case Lang
                Case 1 : Return "Edit Voucher"
                Case 0 : Return "تعديل الإذن"
                Case 3 : Return "Modifier le bon"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        Public Shared Function DeleteVoucher() As String
            Select Case Lang
                Case 1 : Return "Delete Voucher"
                Case 0 : Return "حذف الإذن"
                Case 3 : Return "Supprimer le bon"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' With Lang = 0 the Arabic phrase is returned; with Lang = 1, "View Voucher"; any other
        ''' Lang returns the not-specified keyword.
        ''' </summary>
        Public Shared Function ViewVoucher() As String
            Select Case Lang
                Case 1 : Return "View Voucher"
                Case 0 : Return "مشاهدة الإذن"
                Case 3 : Return "Voir le bon"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function PaymentDetails() As String
            Select Case Lang
                Case 1 : Return "Payment Details"
                Case 0 : Return "تفاصيل السداد"
                Case 3 : Return "Détails du paiement"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The four filter captions that follow share one pattern and no state; each is chosen by
        ''' Lang only.
        ''' </summary>
        Public Shared Function FilterByDate() As String
            Select Case Lang
                Case 1 : Return "Filter by Date"
                Case 0 : Return "تصفية بالتاريخ"
                Case 3 : Return "Filtrer par date"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function FilterByNo() As String
            Select Case Lang
                Case 1 : Return "Filter by No."
                Case 0 : Return "تصفية بالرقم"
                Case 3 : Return "Filtrer par No."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' With Lang = 1 the result is "Filter by Voucher No."; the trailing period belongs to the
        ''' abbreviation and is part of the stored text.
        ''' </summary>
        Public Shared Function FilterByVoucherNo() As String
            Select Case Lang
                Case 1 : Return "Filter by Voucher No."
                Case 0 : Return "تصفية برقم المستند"
                Case 3 : Return "Filtrer par bon No."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function FilterByDueDate() As String
            Select Case Lang
                Case 1 : Return "Filter by Due Date"
                Case 0 : Return "تصفية بتاريخ الإستحقاق"
                Case 3 : Return "Filtrer par date d'échéance"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Caption only; the check box's state and any search it enables are not handled in this
        ''' file.
        ''' </summary>
        Public Shared Function AdvancedSearchTools_CheckBox() As String
            Select Case Lang
                Case 1 : Return "Advanced Search"
                Case 0 : Return "أدوات البحث المتقدمة"
                Case 3 : Return "Recherche Avancée"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Returns one fixed phrase per language; with Lang = 3 it returns the French phrase about
        ''' account files and attachments.
        ''' </summary>
        Public Shared Function ManageFiles_for_CurrentAccount() As String
            Select Case Lang
                Case 1 : Return "Manage Account Files and Attachements"
                Case 0 : Return "ملفات و مرفقات الحساب الحالى"
                Case 3 : Return "Gérer les fichiers de compte et les pièces jointes"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The blank line after the declaration has no effect; the lookup works like every other
        ''' function here.
        ''' </summary>
        Public Shared Function Edit_Starting_Balance() As String

            Select Case Lang
                Case 1 : Return "Edit Starting Balance"
                Case 0 : Return "تعديل رصيد أول المدة"
                Case 3 : Return "Modifier le solde de départ"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same lookup shape as Edit_Starting_Balance above; with Lang = 1 it returns "Select
        ''' Account".
        ''' </summary>
        Public Shared Function Select_Account() As String

            Select Case Lang
                Case 1 : Return "Select Account"
                Case 0 : Return "إختيار الحساب"
                Case 3 : Return "Sélectionner le compte"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Last caption of the region; with Lang = 3 it returns "Sélectionner le bon".
        ''' </summary>
        Public Shared Function SelectVoucher() As String
            Select Case Lang
                Case 1 : Return "Select Voucher"
                Case 0 : Return "إختيار الإذن"
                Case 3 : Return "Sélectionner le bon"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function


#End Region


    End Class

    ''' <summary>
    ''' Groups the texts for "all" entries. Several functions here list Case 0 before Case 1, but
    ''' since each Case is a distinct constant the order of the labels has no effect on which string
    ''' is returned.
    ''' </summary>
    Public Class AllData_CommonValues

        ''' <summary>
        ''' With Lang = 0 the Arabic text is returned first in the listing, with Lang = 1 "All
        ''' Data", with Lang = 3 "Toutes données"; any other Lang gives Keyword_Not_Specified().
        ''' </summary>
        Public Shared Function AllData() As String
            Select Case Lang
                Case 0 : Return "كل البيانات"
                Case 1 : Return "All Data"
                Case 3 : Return "Toutes données"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllBranches() As String
            Select Case Lang
                Case 0 : Return "كل الفروع"
                Case 1 : Return "All Branches"
                Case 3 : Return "Toutes branches"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English text says "All Warehouses" even though the function name differs; callers
        ''' receive the text as listed here.
        ''' </summary>
        Public Shared Function AllStores() As String
            Select Case Lang
                Case 0 : Return "كل المخازن"
                Case 1 : Return "All Warehouses"
                Case 3 : Return "Tous entrepôts"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllClients() As String
            Select Case Lang
                Case 0 : Return "كل العملاء"
                Case 1 : Return "All Clients"
                Case 3 : Return "Tous clients"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllClientsCategories_Ctypes() As String
            Select Case Lang
                Case 0 : Return "كل تقسيمات العملاء"
                Case 1 : Return "All Clients Categories"
                Case 3 : Return "Toutes catégories de clients"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllSuppliers() As String
            Select Case Lang
                Case 0 : Return "كل الموردين"
                Case 1 : Return "All Suppliers"
                Case 3 : Return "Tous fournisseurs"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllVouchers() As String
            Select Case Lang
                Case 0 : Return "كل الإذون"
                Case 1 : Return "All Vouchers"
                Case 3 : Return "Tous bons"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' From here the Cases are listed with 1 first again; the mapping is unchanged: 1 English,
        ''' 0 Arabic, 3 French.
        ''' </summary>
        Public Shared Function AllMainGroups() As String
            Select Case Lang
                Case 1 : Return "All Main Groups"
                Case 0 : Return "كل المجموعات الرئيسية"
                Case 3 : Return "Tous groupes principaux"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllItems() As String
            Select Case Lang
                Case 1 : Return "All Items"
                Case 0 : Return "كل الأصناف"
                Case 3 : Return "Tous produits"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllCities() As String
            Select Case Lang
                Case 1 : Return "All Cities"
                Case 0 : Return "كل المحافظات/المدن"
                Case 3 : Return "Toutes villes"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllAreas() As String
            Select Case Lang
                Case 1 : Return "All Areas"
                Case 0 : Return "كل المناطق"
                Case 3 : Return "Toutes zones"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllWorkers_Employees() As String
            Select Case Lang
                Case 1 : Return "All Employees"
                Case 0 : Return "كل الموظفين"
                Case 3 : Return "Tous employés"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The slash is literal text in each language and is returned as it is; nothing splits the
        ''' string on it.
        ''' </summary>
        Public Shared Function AllPOS() As String
            Select Case Lang
                Case 1 : Return "All Pos Machines/Accounts"
                Case 0 : Return "كل ماكينات البيع/الكاشير"
                Case 3 : Return "Tous PDV Machines / Comptes"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllSafes_Cash_Accounts() As String
            Select Case Lang
                Case 1 : Return "All Cash Accounts"
                Case 0 : Return "كل ح.النقدية/الصندوق"
                Case 3 : Return "Tous comptes de caisse"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function AllBanks() As String
            Select Case Lang
                Case 1 : Return "All Banks"
                Case 0 : Return "كل البنوك"
                Case 3 : Return "Toutes banques"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

    Partial Public Class Validation_CommonErrors

        ''' <summary>
        ''' The whole message is one string with no line breaks, so any wrapping is left to the
        ''' control that shows it. Lang = 1 returns the English sentence, Lang = 0 the Arabic one,
        ''' Lang = 3 the French one.
        ''' </summary>
        Public Shared Function SystemSettings_DoesNotAllow_Adding_NewVouchers_OutsideOfCurrentDayMonthYear() As String
            Select Case Lang
                Case 1 : Return "Current system settings does not allow adding new vouchers with dates not within current day/month/year."
                Case 0 : Return "إعدادات النظام الحالى لا تسمح بإضافة مستندات حركة يومية خارج تاريخ اليوم/الشهر/العام الحالى ، برجاء مراجعة تاريخ المستند."
                Case 3 : Return "les paramètres du système actuel ne permet pas l'ajout de nouveaux coupons avec des dates non dans les cours jour / mois / année."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Prefix with a trailing space, meant to have a field name appended: with Lang = 1, the
        ''' result &amp; "Name" gives "Please Enter Name".
        ''' </summary>
        Public Shared Function Generic_Keyword_PleaseEnter__FollowingSpace() As String
            Select Case Lang
                Case 1 : Return "Please Enter "
                Case 0 : Return "برجاء إدخال "
                Case 3 : Return "SVP entrez "
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Code_ is appended after the colon and space in each language: with Lang = 1 and Code_ =
        ''' "A100" the result is "Unable to find Item with Code/Barcode: A100". VB's &amp; treats
        ''' Nothing as an empty string, so Code_ = Nothing gives text ending in ": ". The Case Else
        ''' branch ignores Code_.
        ''' </summary>
        Public Shared Function UnableToFindItemWithCode(Code_ As String) As String
            Select Case Lang
                Case 1 : Return "Unable to find Item with Code/Barcode: " & Code_
                Case 0 : Return "لم يتم العثور على الصنف بكود/باركود: " & Code_
                Case 3 : Return "Impossible de trouver le produit avec le code / Code barre: " & Code_
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The trailing ellipsis is part of the stored text in every language, so callers should
        ''' not add their own.
        ''' </summary>
        Public Shared Function PleaseSelectEmployee() As String
            Select Case Lang
                Case 1 : Return "Please Select Employee ..."
                Case 0 : Return "برجاء إختيار الموظف ..."
                Case 3 : Return "SVP Sélectionnez Employé ..."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function PleaseSelectPosAccount() As String
            Select Case Lang
                Case 1 : Return "Please Select POS Account ..."
                Case 0 : Return "برجاء إختيار حساب الكاشير ..."
                Case 3 : Return "SVP sélectionnez le compte de caisse ..."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' With Lang = 3 the French message is returned; only the text is supplied, and whether the
        ''' screen actually has data is not checked here.
        ''' </summary>
        Public Shared Function NoDataOnScreen() As String
            Select Case Lang
                Case 1 : Return "No Data On screen..."
                Case 0 : Return "لا يوجد بيانات على الشاشة..."
                Case 3 : Return "Aucune donnée à l'écran ..."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function PleaseSelectItem() As String
            Select Case Lang
                Case 1 : Return "Please select item ..."
                Case 0 : Return "رجاء إختيار الصنف..."
                Case 3 : Return "SVP sélectionnez le produit ..."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Differs from PleaseSelectItem above only in wording; each has its own Select, so
        ''' changing one message leaves the other as it is.
        ''' </summary>
        Public Shared Function PleaseSelectOneItemOnly() As String
            Select Case Lang
                Case 1 : Return "Please select One item Only ..."
                Case 0 : Return "رجاء إختيار صنف واحد فقط ..."
                Case 3 : Return "SVP sélectionnez un seul Produit ..."
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

End Class
