' Supplies localized captions, column headers, input prompts and confirmation questions as shared
' functions grouped into nested classes of MC_Translation. Each function reads the shared Lang
' value on every call and picks a literal through a Select Case: 0 gives the Arabic text, 1 the
' English text, 3 the French text, and any other value, including 2, falls through to
' Keyword_Not_Specified. Nothing is cached or stored between calls, so the only ordering
' requirement is that Lang is set before a caption is fetched, and a change of Lang affects the
' very next call. A few functions return fragments meant to be concatenated by the caller, which
' is why some of them carry deliberate trailing spaces or take an argument. The Imports line lets
' unqualified names from SoftexEngine.Softex_Library_Variables_and_Routines resolve inside these
' classes.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class MC_Translation

    Partial Public Class AccountingTerms
        '<repeated to be shared with Sub_Trans_FormNames>
        Public Shared Function DebitValue() As String
            ' Lang is evaluated on each call rather than captured once, so a caption fetched
            ' before a language switch keeps its old text and callers must call again to refresh
            ' it. Example: with Lang = 1 this returns "Debit Value"; with Lang = 2 no Case matches
            ' and the Else branch supplies the fallback.
            Select Case Lang
                Case 0
                    Return "قيمة مدينة"
                Case 1
                    Return "Debit Value"
                Case 3
                    Return "Valeur de débit"
                Case Else
                    ' The Else branch catches every Lang outside 0, 1 and 3, including 2 and
                    ' negative values, so an unsupported language produces the shared fallback
                    ' text instead of Nothing and callers never need a null check on the result.
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Uses exactly the same 0/1/3 mapping as DebitValue, so paired debit and credit captions
        ''' always switch language together and can never end up in two different languages for one
        ''' Lang value.
        ''' </summary>
        Public Shared Function CreditValue() As String
            Select Case Lang
                Case 0
                    Return "قيمة دائنة"
                Case 1
                    Return "Credit Value"
                Case 3
                    Return "Valeur de crédit"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The Else branch here calls the qualified MC_Translation.Keyword_Not_Specified without
        ''' parentheses; Visual Basic lets a parameterless call omit them, so this reaches the same
        ''' fallback as the unqualified Keyword_Not_Specified() used in the other functions.
        ''' </summary>
        Public Shared Function StartBalanceDate() As String
            Select Case Lang
                Case 0
                    Return "تاريخ أول المدة"
                Case 1
                    Return "Starting Balance Date"
                Case 3
                    Return "Date de début de solde"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified
            End Select
        End Function

        ''' <summary>
        ''' Same three-language mapping as the rest of the class; because each function is
        ''' independent, adding a new language means adding a Case to every function, otherwise that
        ''' function silently returns the fallback.
        ''' </summary>
        Public Shared Function BadDebts() As String
            Select Case Lang
                Case 0
                    Return "ديون معدومة"
                Case 1
                    Return "Bad Debts"
                Case 3
                    Return "Créances irrécouvrables"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified
            End Select
        End Function
        ''' <summary>
        ''' The English text here is in sentence case while DebitValue and CreditValue use title
        ''' case; strings are returned exactly as written, so layouts and comparisons must not
        ''' assume consistent casing across functions.
        ''' </summary>
        Public Shared Function CostOfSoldGoods() As String
            Select Case Lang
                Case 0
                    Return "تكلفة البضاعة المباعة"
                Case 1
                    Return "Cost of sold goods"
                Case 3
                    Return "Coût des marchandises vendues"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified
            End Select
        End Function

        ''' <summary>
        ''' Returns a standalone label with no trailing space or separator, so a caller that appends
        ''' an account name or amount must add its own spacing.
        ''' </summary>
        Public Shared Function TotalBalances() As String
            Select Case Lang
                Case 0
                    Return "إجمالى أرصدة"
                Case 1
                    Return "Total balances"
                Case 3
                    Return "Total des soldes"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified
            End Select
        End Function

    End Class

    ''' <summary>
    ''' Offers each comparison in two forms, a spelled-out phrase from the _Text functions and a
    ''' two-character operator from the _Symbol functions, both driven by the same Lang switch.
    ''' </summary>
    Public Class MathTerms

        ''' <summary>
        ''' The wording returned is a plain phrase with no operand placeholders, so callers build
        ''' the full condition text by concatenating values around it themselves.
        ''' </summary>
        Public Shared Function GreaterThanOrEqual_Text() As String
            Select Case Lang
                Case 0
                    Return "أكبر من أو يساوى"
                Case 1
                    Return "Greater than or equal"
                Case 3
                    Return "Supérieur ou égal"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function LessThanOrEqual_Text() As String
            Select Case Lang
                Case 0
                    Return "أصغر من أو يساوى"
                Case 1
                    Return "Less than or equal"
                Case 3
                    Return "Moins ou égal"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' For Lang 0 the two characters come back in the opposite order ("&lt;=") from Lang 1 and
        ''' 3 ("&gt;="), and LessThanOrEqual_Symbol mirrors this. Code that parses or compares the
        ''' returned operator must therefore not assume one fixed character sequence: with Lang = 0
        ''' this function gives "&lt;=" while LessThanOrEqual_Symbol gives "&gt;=".
        ''' </summary>
        Public Shared Function GreaterThanOrEqual_Symbol() As String
            Select Case Lang
                Case 0
                    Return "<="
                Case 1
                    Return ">="
                Case 3
                    Return ">="
                ' An unmatched Lang yields the fallback text rather than an operator, so any
                ' expression assembled from this result contains words instead of a symbol in that
                ' case.
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function LessThanOrEqual_Symbol() As String
            Select Case Lang
                Case 0
                    ' Mirror of the Lang 0 branch in GreaterThanOrEqual_Symbol: the character
                    ' order here is reversed relative to the English and French branches just
                    ' below.
                    Return ">="
                Case 1
                    Return "<="
                Case 3
                    Return "<="
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Groups manufacturing captions into two nested classes, one with general terms and one with
    ''' production-order column headers; both follow the same per-call Lang switch as the outer
    ''' classes.
    ''' </summary>
    Public Class Industrial_module
        Public Class Industrial_CommonTerms
            ''' <summary>
            ''' The member name is used as it stands; callers must reference this exact spelling,
            ''' and renaming it would break every call site.
            ''' </summary>
            Public Shared Function ProdcutionWorkOrder() As String
                Select Case Lang
                    Case 0
                        Return "أمر تشغيل"
                    Case 1
                        Return "Prod. Order"
                    Case 3
                        Return "Ordre de production"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' Returns only the caption for a shift; it carries no shift number or time range,
            ''' which callers append themselves.
            ''' </summary>
            Public Shared Function Shift() As String
                Select Case Lang
                    Case 0
                        Return "وردية"
                    Case 1
                        Return "Work Shift"
                    Case 3
                        Return "Temps de travail"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class

        ''' <summary>
        ''' Most cost measures come in a _Short form and a full form. The short form abbreviates the
        ''' Arabic and English captions, while the French text is identical in both, so narrowing a
        ''' column by switching to the _Short function saves width only when Lang is 0 or 1.
        ''' </summary>
        Public Class Production_Order_Columns

            ''' <summary>
            ''' Example: with Lang = 1 this gives "P. Raw Materials Cost" against "Planned Raw
            ''' Materials Cost" from the full form; with Lang = 3 both functions return the same
            ''' French text.
            ''' </summary>
            Public Shared Function Planned_RawMaterialsCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ت. خامات مخططة"
                    Case 1
                        Return "P. Raw Materials Cost"
                    Case 3
                        Return "Plan du coût des matières premières"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Planned_RawMaterialsCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة خامات مخططة"
                    Case 1
                        Return "Planned Raw Materials Cost"
                    Case 3
                        Return "Plan du coût des matières premières"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' The English abbreviation here uses the singular "Material" while the full form uses
            ''' "Materials"; the strings are returned verbatim, so headers built from the two forms
            ''' differ in more than the prefix.
            ''' </summary>
            Public Shared Function Actual_RawMaterialsCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ت. خامات فعلية"
                    Case 1
                        Return "A. Raw Material Cost"
                    Case 3
                        Return "Coût réel des matières premières"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Actual_RawMaterialsCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة خامات فعلية"
                    Case 1
                        Return "Actual Raw Materials Cost"
                    Case 3
                        Return "Coût réel des matières premières"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' Unlike the other _Short functions, the English text here is the same "Planned
            ''' Expenses" returned by the full form, so only the Arabic caption is shortened.
            ''' </summary>
            Public Shared Function Planned_Expenses_Short() As String
                Select Case Lang
                    Case 0
                        Return "ت. مصروفات مخططة"
                    Case 1
                        Return "Planned Expenses"
                    Case 3
                        Return "Dépenses prévues"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Planned_Expenses() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة مصروفات مخططة"
                    Case 1
                        Return "Planned Expenses"
                    Case 3
                        Return "Dépenses prévues"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' Actual expenses have a single function with no _Short counterpart, in contrast to
            ''' the planned pair above it.
            ''' </summary>
            Public Shared Function ActualExpenses() As String
                Select Case Lang
                    Case 0
                        Return "ت. مصروفات فعلية"
                    Case 1
                        Return "Actual Expenses"
                    Case 3
                        Return "Dépenses réelles"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function


            ''' <summary>
            ''' With Lang = 1 the prefix "P." marks planned, matching the pattern of the
            ''' raw-material and damaged-cost short captions; the French text equals the full
            ''' form's.
            ''' </summary>
            Public Shared Function Planned_AccessoriesCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ت. مستلزمات مخططة"
                    Case 1
                        Return "P. Accessories Cost"
                    Case 3
                        Return "Accessoires prévus Coût"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Planned_AccessoriesCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة مستلزمات إنتاج مخططة"
                    Case 1
                        Return "Planned Accessories Cost"
                    Case 3
                        Return "Accessoires prévus Coût"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' The "A." prefix in the English branch marks actual cost, the counterpart of the "P."
            ''' used by the planned short captions.
            ''' </summary>
            Public Shared Function Actual_AccessoriesCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ت. مستلزمات فعلية"
                    Case 1
                        Return "A. Accessories Cost"
                    Case 3
                        Return "Coût réel des accessoires"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Actual_AccessoriesCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة مستلزمات إنتاج فعلية"
                    Case 1
                        Return "Actual Accessories Cost"
                    Case 3
                        Return "Coût réel des accessoires"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' Short planned caption for damaged cost; as elsewhere in this class, only the Arabic
            ''' and English branches are abbreviated.
            ''' </summary>
            Public Shared Function Planned_DamagedCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ق. تالف مخطط"
                    Case 1
                        Return "P. Damaged Cost"
                    Case 3
                        Return "Plan du coût des dommages"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Planned_DamagedCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة تالف مخططة"
                    Case 1
                        Return "Planned Damaged Cost"
                    Case 3
                        Return "Plan du coût des dommages"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Actual_DamagedCost_Short() As String
                Select Case Lang
                    Case 0
                        Return "ق. تالف فعلى"
                    Case 1
                        Return "A. Damaged Cost"
                    Case 3
                        Return "Coût réel des dommages"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function Actual_DamagedCost() As String
                Select Case Lang
                    Case 0
                        Return "تكلفة تالف فعلية"
                    Case 1
                        Return "Actual Damaged Cost"
                    Case 3
                        Return "Coût réel des dommages"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            ''' <summary>
            ''' TotalPlannedCost and TotalActualCost form a pair with no _Short variants, so the
            ''' same caption is returned whichever column width the caller uses.
            ''' </summary>
            Public Shared Function TotalPlannedCost() As String
                Select Case Lang
                    Case 0
                        Return "إجمالى تكلفة مخططة"
                    Case 1
                        Return "Total Planned Cost"
                    Case 3
                        Return "Coût total des dépenses prévues"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function

            Public Shared Function TotalActualCost() As String
                Select Case Lang
                    Case 0
                        Return "إجمالى تكلفة فعلية"
                    Case 1
                        Return "Total Actual Cost"
                    Case 3
                        Return "Coût total des dépenses réelles"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function


        End Class
    End Class


    ''' <summary>
    ''' Holds the prompt texts used when asking the user to type a value or answer a question; each
    ''' function is independent and returns a complete sentence ready for display.
    ''' </summary>
    Public Class AskforInputMsg
        '@@@@ ItemPhoto
        Public Shared Function Do_You_Want_To_Preview_Voucher_With_ItemPhotos_Now() As String
            ' All three language branches end with a question mark, so the result can be passed
            ' straight to a yes/no prompt without extra punctuation.
            Select Case Lang
                Case 0
                    Return "هل تريد مشاهدة المستند الحالى بصور الأصناف الأن؟"
                Case 1
                    Return "Would you like to preview current voucher with item photos now?"
                Case 3
                    Return "Voulez-vous un aperçu du projet de loi en cours avec des photos de l'objet maintenant?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Adjustment_Voucher
        Public Shared Function PleaseEnterQty() As String
            ' The trailing ellipsis is kept in every language branch, so callers should not append
            ' their own punctuation.
            Select Case Lang
                Case 0
                    Return "برجاء إدخال الكمية ..."
                Case 1
                    Return "Please Enter Qty ..."
                Case 3
                    Return "Entrez La quantité ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Custom_Report
        Public Shared Function PleaseEnterReportTitle() As String
            Select Case Lang
                Case 0
                    Return "رجاء إدخال عنوان التقرير . . ."
                Case 1
                    Return "Please enter report title . . ."
                Case 3
                    Return "Veuillez entrer le titre du rapport"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Item File, Invoice
        Public Shared Function PleaseEnterItemCode_Barcode() As String
            ' The slash in "Code/Barcode" is part of the returned text in every branch.
            Select Case Lang
                Case 0
                    Return "رجاء إدخال كود/باركود الصنف"
                Case 1
                    Return "Please enter item Code/Barcode"
                Case 3
                    Return "Veuillez entrer le code/le code-barres de l'objet"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Item File
        Public Shared Function PleaseEnterPrice() As String
            ' The Arabic branch ends with a trailing space after the dots while the English branch
            ' does not; text is returned verbatim, so any equality check against a displayed
            ' prompt must match that whitespace exactly.
            Select Case Lang
                Case 0
                    Return "برجاء إدخال السعر . . . "
                Case 1
                    Return "Please enter price . . ."
                Case 3
                    Return "Entrez le prix"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Basic_Tables
        Public Shared Function PleaseSelectFromTheList() As String
            Select Case Lang
                Case 0
                    Return "رجاء الإختيار من القائمة"
                Case 1
                    Return "Please Select from the list"
                Case 3
                    Return "Sélectionnez dans la liste"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Accounts_Tree
        Public Shared Function PleaseEnterNewAccountName() As String
            Select Case Lang
                Case 0
                    Return "رجاء إدخال إسم الحساب الجديد؟"
                Case 1
                    Return "Please enter New account Name?"
                Case 3
                    Return "Entrez Nouveau nom de compte?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ CashBonds, DebitBonds, CreditBonds, AddOtherBonds
        Public Shared Function Please_Enter_Reason_For_Delete() As String
            ' Returns only the request sentence; the reason the user types is collected and stored
            ' by the caller.
            Select Case Lang
                Case 0
                    Return "برجاء إدخال سبب الحذف"
                Case 1
                    Return "Please enter Reason for Delete ?"
                Case 3
                    Return "Entrez la raison de la suppression?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ CashBonds, DebitBonds, CreditBonds
        Public Shared Function Do_you_Want_Add_another_Voucher() As String
            Select Case Lang
                Case 0
                    Return "هل تريد إضافة إذن جديد ؟"
                Case 1
                    Return "Do you want to add another voucher ?"
                Case 3
                    Return "Voulez-vous ajouter un autre pièce justificative?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ CashBonds, DebitBonds, CreditBonds
        Public Shared Function Do_You_Want_To_Preview_Voucher_Now() As String
            ' A function with this same name exists in Confirmation_Common_Messages and returns a
            ' different question there, so the class qualifier alone decides which text a caller
            ' receives.
            Select Case Lang
                Case 0
                    Return "هل تريد مشاهدة الإذن و طباعته ؟"
                Case 1
                    Return "Would you like to view Voucher Now ?"
                Case 3
                    Return "Voulez-vous afficher le pièce justificative maintenant?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Basic_Tables
        Public Shared Function PleaseEntercategoryName() As String
            Select Case Lang
                Case 0
                    Return "برجاء إدخال إسم التصنيف . . ."
                Case 1
                    Return "Please enter category name . . ."
                Case 3
                    Return "Entrez le nom de la catégorie . . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Inventory_Open, Invoices, Issue_Permission, UserPermissions
        Public Shared Function ConfirmApplying_Generic(ByVal AddedKeyWord_ As String) As String
            ' Appends the caller's keyword to a fixed prefix that ends in a space. Example: Lang =
            ' 1 with AddedKeyWord_ = "Inventory" gives "Confirm applying Inventory". If
            ' AddedKeyWord_ is Nothing, Visual Basic's & treats it as an empty string, leaving
            ' just the prefix with its trailing space.
            Select Case Lang
                Case 0
                    Return "تأكيد تنفيذ " & AddedKeyWord_
                Case 1
                    Return "Confirm applying " & AddedKeyWord_
                Case 3
                    Return "Confirmer implémentation " & AddedKeyWord_
                Case Else
                    ' The Else branch discards AddedKeyWord_ entirely, so for an unmatched Lang
                    ' the caller's keyword never appears in the result.
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Holds the questions and message prefixes shown in confirmation dialogs; as in the other
    ''' classes, every member rereads Lang on each call.
    ''' </summary>
    Public Class Confirmation_Common_Messages
        '@@@@ Generic
        Public Shared Function Conf_ChangedOfCurrentRecordNotSaved_WouldYouLikeToSaveChangesBeforeLoadingOtherItems() As String
            ' Returns one complete question, so the caller displays it unchanged instead of
            ' joining it with other fragments.
            Select Case Lang
                Case 0
                    Return "لم يتم حفظ التعديلات على البيان الحالى، هل تريد حفظ التعديلات قبل الإنتقال لبيان أخر؟"
                Case 1
                    Return "Changes on current record are not saved yet, Would you like to save changes before moving to other record?"
                Case 3
                    Return "Modifications sur l'enregistrement actuel ne sont pas encore enregistrées. Voulez-vous enregistrer les modifications avant de passer à un autre enregistrement?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Accounts_Tree
        Public Shared Function Conf_WouldYouLikeToAddCityAndAreaFieldsToAddressField() As String
            Select Case Lang
                Case 0
                    Return "هل تريد إضافة المحافظة و المنطقة على العنوان؟"
                Case 1
                    Return "Would you like to add city and area fields to the address?"
                Case 3
                    Return "Voulez-vous ajouter des champs de ville et de zone à l'adresse?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Print_Set
        Public Shared Function WouldYouLikeToProceed_QuestionMark_GeneralQuestion() As String
            Select Case Lang
                Case 0
                    Return "هل تريد الإستمرار؟"
                Case 1
                    Return "Would you like to proceed?"
                Case 3
                    Return "Voulez-vous continuer?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Voucher_RowData_Settings
        Public Shared Function Conf_WouldYouLikeToViewVoucherRemarksWithinthereport_QuestionMark() As String
            Select Case Lang
                Case 0
                    Return "هل تريد مشاهدة ملاحظات المستندات المخزنية داخل التقرير؟"
                Case 1
                    Return "Would you like to view voucher remarks within the report?"
                Case 3
                    Return "Voulez-vous voir les remarques de factures dans le rapport?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@' AddAnotherVoucher, ApplyingObject, EditingObject, Deleting_,
        Public Shared Function ConfirmSaving_Keyword_Space() As String
            ' The trailing space in every branch is required because callers append a noun
            ' directly. Example: Lang = 1 and "Voucher" appended gives "Confirm Saving Voucher";
            ' without the space the result would read "Confirm SavingVoucher".
            Select Case Lang
                Case 0
                    Return "تأكيد تسجيل "
                Case 1
                    Return "Confirm Saving "
                Case 3
                    Return "Confirmer l'enregistrement "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@' Basic_Tables
        Public Shared Function ConfirmAdding_Keyword_Space() As String
            ' Same trailing-space rule as ConfirmSaving_Keyword_Space: the caller's noun follows
            ' directly after the space.
            Select Case Lang
                Case 0
                    Return "تأكيد إضافة "
                Case 1
                    Return "Confirm Adding "
                Case 3
                    Return "Confirmer l'ajout "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@' Basic_Tables
        Public Shared Function ConfirmEditing_Keyword_Space() As String
            ' Another prefix ending in a space; removing it from any branch would run the appended
            ' noun into the verb for that language only.
            Select Case Lang
                Case 0
                    Return "تأكيد تعديل "
                Case 1
                    Return "Confirm Editing "
                Case 3
                    Return "Confirmer Edition "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Accounts_Tree
        Public Shared Function WouldYouLikeToAddAnotherAccount() As String
            Select Case Lang
                Case 0
                    Return "هل تريد إضافة حساب أخر؟"
                Case 1
                    Return "Would you like to add other Account?"
                Case 3
                    Return "Voulez-vous ajouter d'autres comptes?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ AdjustmentsVouchers, CashBonds, DebitBonds, CreditBonds, AddOtherBonds
        Public Shared Function VoucherSavedSuccessfully_WouldYouLikeToAddAnotherVoucher() As String
            ' A single string both reports success and asks the follow-up question, so the caller
            ' needs one yes/no prompt rather than two messages.
            Select Case Lang
                Case 0
                    Return "تم تسجيل المستند ، هل تريد تسجيل مستند أخر ؟"
                Case 1
                    Return "Voucher Saved successfully, Would you like to add other Voucher?"
                Case 3
                    Return "Facture Économisée avec succès, Voulez-vous ajouter une autre facture?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Accounts_Tree
        Public Shared Function UnableToSaveAccount_WithoutName_WouldyouLikeToRemoveAccountsWithoutNames() As String
            ' Combines the reason the save failed with the removal question in one sentence, so
            ' answering yes is the only input the caller gets for both parts.
            Select Case Lang
                Case 0
                    Return "لا يمكن تسجيل حساب بدون إسم ، هل تريد حذف الحسابات المسجلة بدون أسماء؟"
                Case 1
                    Return "Unable to save any account without name, would you like to Remove all accounts without names?"
                Case 3
                    Return "Impossible d'enregistrer un compte sans nom, souhaitez-vous supprimer tous les comptes sans nom?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Generic, Basic_Tables, ... etc
        Public Shared Function Records_are_not_Saved_Are_you_Sure_you_Want_To_exit_Without_Saving() As String
            Select Case Lang
                Case 0
                    Return "لم يتم حفظ البيانات المدخله ، هل تريد الخروج بدون حفظها؟ "
                Case 1
                    Return "Records are not saved, Are you sure you want to exit without Saving?"
                Case 3
                    Return "Les données ne sont pas enregistrées, Voulez-vous vraiment quitter sans enregistrer?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        '@@@@ Account_Ledger, Account_Statement
        Public Shared Function Do_You_Want_To_Preview_Voucher_Now() As String
            ' Despite sharing its name with the member in AskforInputMsg, this one returns a
            ' question about including records for all sub accounts; the two coexist because each
            ' belongs to a different nested class.
            Select Case Lang
                Case 0
                    Return "هل تريد عرض بيانات كل الحسابات الفرعية فى التقرير؟"
                Case 1
                    Return "Would you like to include records for all sub accounts?"
                Case 3
                    Return "Voulez-vous inclure des enregistrements pour tous les sous-comptes?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ AdjustmentsVouchers, AddOtherBonds
        Public Shared Function VoucherNoAlreadyExists_WouldYouLikeToLoadNextAvailableNo() As String
            ' One question covers both the duplicate-number notice and the offer to load the next
            ' available number, so the lookup of that number is left entirely to the caller.
            Select Case Lang
                Case 0
                    Return "رقم الإذن مسجل من قبل ، لا يمكن تسجيل أكثر من إذن بنفس الرقم. هل تريد البحث عن الرقم المتاح التالى؟"
                Case 1
                    Return "Voucher No. already used before, would you like to load the next available no.?"
                Case 3
                    Return "Numéro de facture déjà utilisé avant, souhaitez-vous charger le prochain numéro disponible?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Generic
        Public Shared Function ConfirmDelete_2P_Space() As String
            ' Every branch ends in a colon followed by a space, so the caller appends the item
            ' being deleted directly. The French text begins with a lowercase letter and is
            ' returned as written.
            Select Case Lang
                Case 0
                    Return "تأكيد حذف: "
                Case 1
                    Return "Confirm Delete: "
                Case 3
                    Return "confirmer supprimer : "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        '@@@@ Generic
        Public Shared Function Do_You_Want_to_Save_Changes_Before_Exit() As String
            ' The Arabic branch ends with a trailing space and the others do not; the text is
            ' returned verbatim.
            Select Case Lang
                Case 0
                    Return "هل تريد حفظ التعديلات قبل الخروج؟ "
                Case 1
                    Return "Would you like to save changes before exiting?"
                Case 3
                    Return "Voulez-vous enregistrer les modifications avant de quitter?"
                Case Else
                    Return Keyword_Not_Specified()

            End Select
        End Function
    End Class

    '@@@@ Basic_Files
    Public Class Workers_and_Employees
        ''' <summary>
        ''' Gender_title returns the column caption, while Male, Female and Gender_Unspecified
        ''' return the three choices shown under it.
        ''' </summary>
        Public Shared Function Gender_title() As String
            Select Case Lang
                Case 0
                    Return "النوع"
                Case 1
                    Return "Gender"
                Case 3
                    Return "Genre"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The returned word changes with Lang, so code that stores or compares the displayed text
        ''' rather than a code value will see different strings for the same choice under different
        ''' languages.
        ''' </summary>
        Public Shared Function Male() As String
            Select Case Lang
                Case 0
                    Return "ذكر"
                Case 1
                    Return "Male"
                Case 3
                    Return "Mâle"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Female() As String
            Select Case Lang
                Case 0
                    Return "أنثى"
                Case 1
                    Return "Female"
                Case 3
                    Return "Femelle"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Covers the case where neither Male nor Female applies; it is a separate caption, not the
        ''' Keyword_Not_Specified fallback.
        ''' </summary>
        Public Shared Function Gender_Unspecified() As String
            Select Case Lang
                Case 0
                    Return "غير محدد"
                Case 1
                    Return "Unspecified"
                Case 3
                    Return "Pas spécifié"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

    Public Class CommonKeyWords
        ''' <summary>
        ''' Has a space on both sides so it can be placed between two words. Example: with Lang = 1,
        ''' "Days" &amp; Space_And_Space() &amp; "Hours" gives "Days and Hours". The French branch
        ''' returns a capitalised "Et".
        ''' </summary>
        Public Shared Function Space_And_Space() As String
            Select Case Lang
                Case 0
                    Return " و "
                Case 1
                    Return " and "
                Case 3
                    Return " Et "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    Public Class AdjustmentsVouchers
        ''' <summary>
        ''' AdjustmentVoucher_Single and AdjustmentVouchers_Plural are separate functions, so the
        ''' caller chooses singular or plural itself; nothing here looks at a count.
        ''' </summary>
        Public Shared Function AdjustmentVoucher_Single() As String
            Select Case Lang
                Case 0
                    Return "مستند قيود تسوية"
                Case 1
                    Return "Adjustments Voucher"
                Case 3
                    Return "Bon d'ajustement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Plural caption, used wherever more than one voucher is meant; the choice between this
        ''' and the singular form is made entirely by the caller.
        ''' </summary>
        Public Shared Function AdjustmentVouchers_Plural() As String
            Select Case Lang
                Case 0
                    Return "مستندات قيود تسوية"
                Case 1
                    Return "Adjustments Vouchers"
                Case 3
                    Return "Bons d'ajustement"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    Partial Public Class Time_Generic_Keywords
        ''' <summary>
        ''' Returns a bare word with no surrounding spaces, so callers add spacing around a number
        ''' themselves. Example: with Lang = 1, 5 &amp; " " &amp; Days() gives "5 Days".
        ''' </summary>
        Public Shared Function Days() As String
            Select Case Lang
                Case 0
                    Return "يوم"
                Case 1
                    Return "Days"
                Case 3
                    Return "Jours"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

End Class
