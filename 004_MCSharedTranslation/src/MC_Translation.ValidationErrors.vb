' Supplies the localized message texts that screens show when a required choice or value is
' missing, a record can't be found, saved, printed or deleted, or the user lacks a permission.
' Each shared function reads the shared Lang value once, returns the English, Arabic or French
' literal for it, and hands any other Language value to Keyword_Not_Specified(). The functions
' keep no state and test no condition themselves: the caller decides that a check failed and then
' asks for the matching text. Because Lang is read on each call, the text follows whatever
' language is active at that moment, so a result the caller stores keeps its old language after a
' switch.
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class MC_Translation

    Partial Public Class Validation_CommonErrors

        ''' <summary>
        ''' Sets the pattern every function in both nested classes follows. Select Case evaluates
        ''' Lang a single time and returns at the first matching Case, so a call costs one
        ''' comparison chain and one return. For example, with Lang equal to Language.Fr the call
        ''' returns the French literal and never reaches Case Else. The cost-center prompt is only
        ''' text; the caller must still find that no cost center was chosen before showing it.
        ''' </summary>
        Public Shared Function PleaseSelectCC() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Cost Center ..."
                Case Language.Ar
                    Return "رجاء إختيار مركز التكلفة..."
                Case Language.Fr
                    Return "SVP sélectionnez Centre de coûts"
                ' Any Language value other than En, Ar and Fr lands here, so the function still
                ' returns a value, namely whatever Keyword_Not_Specified() yields, instead of
                ' ending without a Return.
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Prompt for an analysis activity that wasn't chosen. Every function here lists the same
        ''' three languages, so supporting another language means adding a Case to each of them;
        ''' until then that language gets the Case Else text.
        ''' </summary>
        Public Shared Function PleaseSelectActivity() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Analysis Activity ..."
                Case Language.Ar
                    Return "رجاء إختيار النشاط التحليلى ..."
                Case Language.Fr
                    Return "SVP sélectionnez Activité d'analyse ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Names no voucher kind, unlike PleaseSelectPurchasingVoucher and
        ''' PleaseSelect_SalesVoucher further down, so it suits a selector where the kind doesn't
        ''' matter to the message.
        ''' </summary>
        Public Shared Function PleaseSelectVoucher() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Voucher ..."
                Case Language.Ar
                    Return "رجاء إختيار الإذن ..."
                Case Language.Fr
                    Return "SVP sélectionnez le bon ...'"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Text for an importing contract that must be picked before the caller can go on; the
        ''' Arabic wording asks for the contract to be chosen first.
        ''' </summary>
        Public Shared Function PleaseSelectImportingContract() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Importing Contract ..."
                Case Language.Ar
                    Return "رجاء إختيار التعاقد أولا ..."
                Case Language.Fr
                    Return "SVP sélectionnez Contrat d'importation ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Paired with PleaseSelectCreditAccount. The two return different texts, so the caller can
        ''' tell the user which side of the entry lacks an account.
        ''' </summary>
        Public Shared Function PleaseSelectDebitAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Debit account ..."
                Case Language.Ar
                    Return "رجاء اختيار الحساب المدين ..."
                Case Language.Fr
                    Return "SVP sélectionnerz le compte de débit ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Paired with PleaseEnterCreditAmount for the amount on the debit side. An amount that is
        ''' present but zero is covered instead by the "without value" messages further down.
        ''' </summary>
        Public Shared Function PleaseEnterDebitAmount() As String
            Select Case Lang
                Case Language.En
                    Return "Please enter Debit amount ..."
                Case Language.Ar
                    Return "رجاء إدخال القيمة المدينة ..."
                Case Language.Fr
                    Return "SVP entrez le montant de débit ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and French texts ask for a transaction description, and the Arabic text for
        ''' the movement's statement line; the caller decides when that text counts as empty.
        ''' </summary>
        Public Shared Function PleaseEnterMoveText() As String
            Select Case Lang
                Case Language.En
                    Return "Please enter transaction description ..."
                Case Language.Ar
                    Return "رجاء إدخال بيان الحركة..."
                Case Language.Fr
                    Return "SVP entrez la description de la transaction ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Covers an exchange rate left empty. A rate that is entered but is zero or below has its
        ''' own text in Currency_Exchange_Rate_Must_Be_Greater_than_Zero, so the caller picks the
        ''' function that matches the check that failed.
        ''' </summary>
        Public Shared Function PleaseEnterExchangeRate() As String
            Select Case Lang
                Case Language.En
                    Return "Please enter Exchange rate ..."
                Case Language.Ar
                    Return "رجاء إدخال سعر الصرف ..."
                Case Language.Fr
                    Return "SVP entrez le taux de change ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Credit-side counterpart of PleaseEnterDebitAmount, with the same three-language shape
        ''' and the same Case Else fallback.
        ''' </summary>
        Public Shared Function PleaseEnterCreditAmount() As String
            Select Case Lang
                Case Language.En
                    Return "Please enter Credit amount ..."
                Case Language.Ar
                    Return "رجاء إدخال القيمة الدائنة ..."
                Case Language.Fr
                    Return "SVP entrez le montant du crédit ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Credit-side counterpart of PleaseSelectDebitAccount. Its English text differs from
        ''' PleaseSelectCreditorAccount further down, so the two are not interchangeable where the
        ''' wording matters.
        ''' </summary>
        Public Shared Function PleaseSelectCreditAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please select Credit account ..."
                Case Language.Ar
                    Return "رجاء اختيار الحساب الدائن ..."
                Case Language.Fr
                    Return "SVP sélectionnez Compte de crédit ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Prompt for the LC account; the name is used as it stands, and the texts carry the same
        ''' abbreviation in English and French.
        ''' </summary>
        Public Shared Function PleaseSelectLCAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please select LC Account ..."
                Case Language.Ar
                    Return "رجاء إختيار حساب الإعتماد ..."
                Case Language.Fr
                    Return "SVP sélectionnez Compte de LC ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Asks for an expense category, not an expense account; the account prompt is
        ''' PleaseSelectExpenseAccount, whose texts are different.
        ''' </summary>
        Public Shared Function PleaseSelectExpenseCategory() As String
            Select Case Lang
                Case Language.En
                    Return "Please select expense category ..."
                Case Language.Ar
                    Return "رجاء إختيار نوع/تصنيف المصروف ..."
                Case Language.Fr
                    Return "SVP sélectionnez une catégorie de dépenses ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The texts name both choices joined by a slash, so one prompt serves a selector that
        ''' lists branches and outlets together.
        ''' </summary>
        Public Shared Function PleaseSelectBranch_Outlet() As String
            Select Case Lang
                Case Language.En
                    Return "Please select branch/outlet . . ."
                Case Language.Ar
                    Return "رجاء إختيار الفرع/منفذ البيع . . ."
                Case Language.Fr
                    Return "SVP sélectionnez Branche/Magasin"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Unlike the prompts above, this text reports a failed lookup instead of missing input and
        ''' tells the user to try again after a few seconds. The function retries nothing, so any
        ''' retry, delay or second lookup belongs to the caller.
        ''' </summary>
        Public Shared Function UnableToGetNextAvailableVoucherNo() As String
            Select Case Lang
                Case Language.En
                    Return "Error Occured while Retreiving Next available voucher no., Please Try Again within a few more seconds . . ."
                Case Language.Ar
                    Return "لم يتم التمكن من استرجاع الرقم التالى للمستند  ، برجاء المحاولة مرة أخرى . . ."
                Case Language.Fr
                    Return "Erreur lors de la récupération suivante disponible bon no., S'il vous plaît Veuillez réessayer dans quelques secondes. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Failure report for voucher printing. The English and French texts ask for a retry within
        ''' seconds, while the Arabic text only states that printing failed.
        ''' </summary>
        Public Shared Function ErrorWhilePrintingVoucher() As String
            Select Case Lang
                Case Language.En
                    Return "Error Occured while printing the Voucher , Please Try Again within a few more seconds . . ."
                Case Language.Ar
                    Return "لم يتم التمكن من طباعة الإذن . . . "
                Case Language.Fr
                    Return "Erreur lors de l'impression du Bon, S'il vous plaît Veuillez réessayer dans quelques secondes. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The Arabic text states that a partner current account must be chosen, while the English
        ''' and French texts phrase it as a request.
        ''' </summary>
        Public Shared Function PleaseSelect_PartnerAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Partner Account . . ."
                Case Language.Ar
                    Return "لا بد من إختيار حساب جارى الشركاء . . . "
                Case Language.Fr
                    Return "SVP sélectionnez le compte partenaire. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The English and French texts call the choice a transaction type, while the Arabic text
        ''' speaks of the transaction's direction; callers get one string and can't pick the wording
        ''' per language.
        ''' </summary>
        Public Shared Function PleaseSelect_TransactionDirection() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Transaction Type . . ."
                Case Language.Ar
                    Return "لا بد من إختيار توجية الحركة . . . "
                Case Language.Fr
                    Return "SVP sélectionnez le type de transaction. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Prompt for the account a transaction is posted to; the English wording is generic, so it
        ''' fits any screen with a single account selector.
        ''' </summary>
        Public Shared Function PleaseSelect_TransactionAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Transaction Account . . ."
                Case Language.Ar
                    Return "لا بد من إختيار حساب الحركة . . . "
                Case Language.Fr
                    Return "SVP sélectionnez le compte de transaction..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Prompt for a currency that wasn't chosen. Once a currency is chosen, the rate checks are
        ''' the separate PleaseEnterExchangeRate and
        ''' Currency_Exchange_Rate_Must_Be_Greater_than_Zero messages.
        ''' </summary>
        Public Shared Function PleaseSelectCurrency_CoinField() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select currency . . ."
                Case Language.Ar
                    Return "رجاء إختيار العملة . . ."
                Case Language.Fr
                    Return "SVP sélectionnez la monnaie. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' States the rule that a rate must exceed zero: a rate of 0 or -1.5 is the kind of value
        ''' it describes, while 0.01 is not. The comparison itself is not made here and belongs to
        ''' the caller.
        ''' </summary>
        Public Shared Function Currency_Exchange_Rate_Must_Be_Greater_than_Zero() As String
            Select Case Lang
                Case Language.En
                    Return "Currency Exchange rate must be greated than zero . . ."
                Case Language.Ar
                    Return "سعر الصرف لا بد ان يكون أكبر من صفر . . ."
                Case Language.Fr
                    Return "Taux de change doit être supérieur à zéro. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English and French texts ask for data copied from an Excel column or sheet, and the
        ''' Arabic text for a column chosen from an Excel file; the function doesn't inspect the
        ''' clipboard or any sheet.
        ''' </summary>
        Public Shared Function PleaseCopyColumndFromExcelSheet() As String
            Select Case Lang
                Case Language.En
                    Return "Please copy data from Excel Column . . ."
                Case Language.Ar
                    Return "لا بد من إختيار عامود من ملف إكسيل . . . "
                Case Language.Fr
                    Return "SVP copier les données de la feuille Excel. ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' States the rule that two accounts may not share a name. Finding the duplicate is the
        ''' caller's job; PleaseEnterUniqueNameField below gives a shorter text that doesn't mention
        ''' accounts.
        ''' </summary>
        Public Shared Function AccountNameAlreadySavedBefore_UnableToSave2AccountsWithTheSameName() As String
            Select Case Lang
                Case Language.En
                    Return "Account Name Already Saved Before, unable to save multiple accounts with the same name . . ."
                Case Language.Ar
                    Return "إسم الحساب مسجل من قبل ، لا يمكن تسجيل حسابين بنفس الإسم"
                Case Language.Fr
                    Return "Nom du compte Déjà enregistré, impossible d'enregistrer plusieurs comptes avec le même nom. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Purchase-voucher prompt; PleaseSelect_SalesVoucher is its sales counterpart and
        ''' PleaseSelectVoucher the one with no kind named.
        ''' </summary>
        Public Shared Function PleaseSelectPurchasingVoucher() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Purchase Voucher . . ."
                Case Language.Ar
                    Return "رجاء إختيار مستند الشراء . . ."
                Case Language.Fr
                    Return "SVP sélectionnez bon d'achat. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The returned texts ask for a supplier, without the word "account" that appears in the
        ''' function name.
        ''' </summary>
        Public Shared Function PleaseSelectSupplier_Account() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Supplier . . ."
                Case Language.Ar
                    Return "رجاء إختيار المورد . . ."
                Case Language.Fr
                    Return "SVP sélectionnez Fournisseur. . .."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The returned texts ask for a client, without the word "account" that appears in the
        ''' function name.
        ''' </summary>
        Public Shared Function PleaseSelectCustomer_ClientAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Client . . ."
                Case Language.Ar
                    Return "رجاء إختيار العميل . . ."
                Case Language.Fr
                    Return "SVP sélectionnez Client. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Bank-account prompt, the bank-side counterpart of PleaseSelectSafeAccount_CashAccount;
        ''' the function name is used as spelled.
        ''' </summary>
        Public Shared Function PlesaseSelectBankAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Bank Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار حساب البنك. . ."
                Case Language.Fr
                    Return "SVP sélectionnez compte bancaire. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The French literal starts with a space, so the returned text keeps that leading blank
        ''' when shown or joined.
        ''' </summary>
        Public Shared Function PleaseSelectSafeAccount_CashAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Cash Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار ح. النقدية . . ."
                Case Language.Fr
                    Return " SVP sélectionnez compte de caisse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Sales-voucher prompt; its Arabic text ends without the trailing dots most of the other
        ''' prompts have.
        ''' </summary>
        Public Shared Function PleaseSelect_SalesVoucher() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Sales Voucher..."
                Case Language.Ar
                    Return "رجاء إختيار مستند البيع"
                Case Language.Fr
                    Return "SVP sélectionnez le bon de vente ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Revenue-account prompt, paired with PleaseSelectExpenseAccount for screens that need
        ''' both kinds of account.
        ''' </summary>
        Public Shared Function PleaseSelectRevenueAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Revenue Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار حساب الإيرادات"
                Case Language.Fr
                    Return "SVP sélectionnez Compte du revenu. . "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Expense-account prompt; distinct from PleaseSelectExpenseCategory, which asks for a
        ''' category.
        ''' </summary>
        Public Shared Function PleaseSelectExpenseAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Expense Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار حساب المصروفات"
                Case Language.Fr
                    Return "SVP sélectionnez Compte des dépenses. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Worded for the debtor account, and its English text differs from
        ''' PleaseSelectDebitAccount, so the caller chooses between the two by wording.
        ''' </summary>
        Public Shared Function PleaseSelectDebtorAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Debtor Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار الحساب المدين"
                Case Language.Fr
                    Return "SVP sélectionnez le compte débiteur. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Creditor-side counterpart of PleaseSelectDebtorAccount, with its own English text
        ''' distinct from PleaseSelectCreditAccount.
        ''' </summary>
        Public Shared Function PleaseSelectCreditorAccount() As String
            Select Case Lang
                Case Language.En
                    Return "Please Select Creditor Account. . ."
                Case Language.Ar
                    Return "رجاء إختيار الحساب الدائن"
                Case Language.Fr
                    Return "SVP sélectionnez le compte de créditeur. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Refuses a voucher that carries no value. Whether a zero or empty total counts as "no
        ''' value" is decided by the caller before it asks for this text.
        ''' </summary>
        Public Shared Function UnableToSaveVoucherWithoutValue() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to Save Voucher without value . . ."
                Case Language.Ar
                    Return "لا يمكن تسجيل إذن بدون قيمة"
                Case Language.Fr
                    Return "Impossible d'enregistrer le bon sans valeur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same rule as UnableToSaveVoucherWithoutValue, but for a single transaction line instead
        ''' of a whole voucher.
        ''' </summary>
        Public Shared Function UnableToSaveTransactionWithoutValue() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to save transaction without value . . ."
                Case Language.Ar
                    Return "لا يمكن تسجيل حركة بدون قيمة"
                Case Language.Fr
                    Return "Impossible d'enregistrer la transaction sans valeur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Tells the user that no accounting book is open and that one must be opened before the
        ''' chart of accounts can be reached; the function itself opens nothing.
        ''' </summary>
        Public Shared Function ThereIsNoOpenAccountingBook_PleaseOpenAccountingBookFirstToAccessAccountingChart() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to locate open Accounting Book, Please Open Accounting Book First to access Chart . . ."
                Case Language.Ar
                    Return "لا يوجد ملف محاسبى مفتوح ، برجاء فتح ملف حسابات أولا للوصول لدليل الحسابات . . ."
                Case Language.Fr
                    Return "Impossible de trouver ouvrir le fichier Comptabilité, Veuillez ouvrir le fichier Comptabilité. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Refuses to save an entry that isn't balanced. The balance test, for example debits of
        ''' 100 against credits of 90, is the caller's job; this only supplies the text.
        ''' </summary>
        Public Shared Function UnableToSaveUnBalancedEntry() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to Save, Entry is not Balanced . . ."
                Case Language.Ar
                    Return "لا يمكن تسجيل قيد غير متزن . . . "
                Case Language.Fr
                    Return "Impossible d'enregistrer,l'entrée n'est pas équilibrée. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' First of four "no data" messages. Each names the action that had nothing to work on
        ''' (save, revision, search, export), so the caller picks the one for the action the user
        ''' started.
        ''' </summary>
        Public Shared Function NoRecordsAvailableForSave() As String
            Select Case Lang
                Case Language.En
                    Return "There is no data entered to be saved . . ."
                Case Language.Ar
                    Return "لا يوجد بيانات جاهزة للحفظ"
                Case Language.Fr
                    Return "Aucune donnée à enregistrer. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' "No data" text for the revision action.
        ''' </summary>
        Public Shared Function NoRecordsAvailableForRevision() As String
            Select Case Lang
                Case Language.En
                    Return "There is no data entered to be revised . . ."
                Case Language.Ar
                    Return "لا يوجد بيانات جاهزة للمراجعة"
                Case Language.Fr
                    Return "Aucune donnée entrée à réviser. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' "No data" text for the search action.
        ''' </summary>
        Public Shared Function NoRecordsAvailableForSearch() As String
            Select Case Lang
                Case Language.En
                    Return "There is no data to search in . . ."
                Case Language.Ar
                    Return "لا يوجد بيانات متاحة للبحث"
                Case Language.Fr
                    Return "Aucune donnée disponible pour la recherche. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' "No data" text for the export action; its English text ends with a single full stop
        ''' instead of the dotted ellipsis most other texts use.
        ''' </summary>
        Public Shared Function NoRecordsAvailableForExport() As String
            Select Case Lang
                Case Language.En
                    Return "There is no data to be exported."
                Case Language.Ar
                    Return "لا يوجد بيانات جاهزة للتصدير"
                Case Language.Fr
                    Return "Aucune donnée à exporter"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Fits selections that need at least one record; a count of zero is the case it describes,
        ''' while any count from one up is not.
        ''' </summary>
        Public Shared Function NoRecordsSelected_Please_select_One() As String
            Select Case Lang
                Case Language.En
                    Return "No Records Selected, Please Select at least one record!"
                Case Language.Ar
                    Return "لم يتم إختيار اى بيانات ، برجاء إختيار بيان واحد على الأقل"
                Case Language.Fr
                    Return "Aucun enregistrement sélectionné,sélectionnez au moins un enregistrement!"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Lists the Arabic Case before English. Each Case is a distinct constant, so the order
        ''' doesn't change the result; every language still gets its own literal.
        ''' </summary>
        Public Shared Function PleaseSelectStore() As String
            Select Case Lang
                Case Language.Ar
                    Return "رجاء إختيار المخزن . . ."
                Case Language.En
                    Return "Please select warehouse . . ."
                Case Language.Fr
                    Return "SVP sélectionner entrepôt. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Asks for the voucher type rather than a voucher; the Arabic text begins with a polite
        ''' request unlike most other prompts.
        ''' </summary>
        Public Shared Function PleaseSelectVoucherType() As String
            Select Case Lang
                Case Language.Ar
                    Return "برجاء إختيار نوع المستند . . ."
                Case Language.En
                    Return "Please select voucher type . . ."
                Case Language.Fr
                    Return "SVP sélectionnez un type du bon. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Only reports that an email address is not correct; no format check is done here, so the
        ''' caller decides what counts as a valid address.
        ''' </summary>
        Public Shared Function EmailAddressNotCorrect() As String
            Select Case Lang
                Case Language.En
                    Return "Email address is not correct . . ."
                Case Language.Ar
                    Return "عنوان البريد الإليكترونى غير صحيح . . ."
                Case Language.Fr
                    Return "Adresse e-mail n'est pas correcte. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' States that the name field may not be empty; the caller decides whether a name made only
        ''' of blanks counts as empty.
        ''' </summary>
        Public Shared Function PleaseEnterNameField_NameFieldIsObligatory() As String
            Select Case Lang
                Case Language.En
                    Return "Please Enter Value in the Name Field, Name Field cannot be empty . . ."
                Case Language.Ar
                    Return "رجاء إدخال خانة الإسم ، لا يمكن ان تكون خانة الإسم خالية . . ."
                Case Language.Fr
                    Return "SVP Entrez une valeur dans le champ Nom, Nom de champ ne peut pas être vide. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Same rule as the name-field message, applied to the code field.
        ''' </summary>
        Public Shared Function PleaseEnterCodeField_CodeFieldIsObligatory() As String
            Select Case Lang
                Case Language.En
                    Return "Please Enter Value in the Code Field, Code Field cannot be empty . . ."
                Case Language.Ar
                    Return "رجاء إدخال خانة الكود ، لا يمكن ان تكون خانة الكود خالية . . ."
                Case Language.Fr
                    Return "SVP Entrez une valeur dans le champ Code, code de champ ne peut pas être vide. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' General duplicate-name text;
        ''' AccountNameAlreadySavedBefore_UnableToSave2AccountsWithTheSameName is the version that
        ''' names accounts.
        ''' </summary>
        Public Shared Function PleaseEnterUniqueNameField() As String
            Select Case Lang
                Case Language.En
                    Return "Please Enter Unique Name , This name is already saved Before . . ."
                Case Language.Ar
                    Return "رجاء إختيار إسم مميز ، هذا الإسم مسجل من قبل . . ."
                Case Language.Fr
                    Return "SVP Entrez nom unique, ce nom est déjà enregistré avant. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Result text for a lookup that found nothing; the English and French texts end with three
        ''' exclamation marks instead of dots.
        ''' </summary>
        Public Shared Function UnableToLocateTheRequestedRecord() As String
            Select Case Lang
                Case Language.En
                    Return "The requested Record was not Found !!!"
                Case Language.Ar
                    Return "لم يتم العثور على البيان المطلوب . . ."
                Case Language.Fr
                    Return "Données demandées n'ont pas été trouvées !!!"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Refuses a voucher with no number; UnableToGetNextAvailableVoucherNo covers the case
        ''' where a number could not be fetched at all.
        ''' </summary>
        Public Shared Function UnableToSaveVoucherWithoutNumber() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to save Voucher without a number !!!"
                Case Language.Ar
                    Return "لا يمكن تسجيل إذن بدون رقم . . ."
                Case Language.Fr
                    Return "Impossible d'enregistrer Bon sans numéro !!!"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Tells the user that an account must be chosen in the list before the requested feature
        ''' can run.
        ''' </summary>
        Public Shared Function YouMustSelectAccountFromTheListFirst() As String
            Select Case Lang
                Case Language.En
                    Return "You must select an account from the list to run this feature . . ."
                Case Language.Ar
                    Return "رجاء إختيار الحساب أولا من القائمة . . ."
                Case Language.Fr
                    Return "Il doit sélectionner un compte dans la liste pour exécuter cette fonction. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Refuses deleting an account that is linked to other accounts; whether such links exist
        ''' is checked by the caller.
        ''' </summary>
        Public Shared Function UnableToDeleteAccountLinkedToOtherAccounts() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to delete account linked to Other Accounts . . ."
                Case Language.Ar
                    Return "لا يمكن حذف حساب مرتبط بحسابات أخرى . . . "
                Case Language.Fr
                    Return "Impossible de supprimer le compte lié à d'autres comptes. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Refuses deleting an account already used in transactions; paired with
        ''' UnableToDeleteAccountLinkedToOtherAccounts for the other reason a delete is refused.
        ''' </summary>
        Public Shared Function UnableToDeleteAccountAlreadyUsedInTransactions() As String
            Select Case Lang
                Case Language.En
                    Return "You cannot delete an account already used in Transactions within the system ..."
                Case Language.Ar
                    Return "لا يمكن حذف حساب مستخدم فى تسجيل مستندات حركة داخل النظام ..."
                Case Language.Fr
                    Return "Vous ne pouvez pas supprimer un compte déjà utilisé dans Transactions dans le système ..."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The English and French texts speak of saving changes without the required name, while
        ''' the Arabic text says an account can't be left without a name.
        ''' </summary>
        Public Shared Function UnableToSaveChangesWithoutName() As String
            Select Case Lang
                Case Language.En
                    Return "Unable to Save changes without obligatory name field . . ."
                Case Language.Ar
                    Return "لا يمكن ترك الحساب بدون إسم . . . "
                Case Language.Fr
                    Return "Impossible d'enregistrer les modifications sans champ de nom obligatoire. . .'"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Reports a name that contains a single quote; the function only supplies the text, and
        ''' the caller has to detect the quote.
        ''' </summary>
        Public Shared Function UnableToSaveNameFieldWithSingleQuote() As String
            Select Case Lang
                Case Language.En
                    ' In a VB string literal a doubled quote stands for one quote character, so
                    ' the user sees the apostrophe between quotation marks, as " ' ". The Arabic
                    ' and French literals use the same escaping.
                    Return "Unable to save Name field that contains "" ' "" , Please remove invalid characters . . ."
                Case Language.Ar
                    Return "لا يمكن استخدام رمز "" ' "" داخل خانة الإسم . . . "
                Case Language.Fr
                    Return "Impossible d'enregistrer le champ Nom qui contient "" ' "",supprimez les caractères non valides. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Tells the user that editing this kind of voucher is not supported; the Arabic text adds
        ''' that this holds for now.
        ''' </summary>
        Public Shared Function SystemDoesNotSupportEditingThisKindOfVouchers() As String
            Select Case Lang
                Case Language.En
                    Return "System Does not support editing of this kind of vouchers . . ."
                Case Language.Ar
                    Return "لا يدعم النظام تعديل هذا النوع من الإذون فى الوقت الحالى . . . "
                Case Language.Fr
                    Return "Système Ne supporte pas l'édition de ce type de bons. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Refuses editing or deleting records from a period that has been revised and locked. The
        ''' date test is the caller's; this only returns the text.
        ''' </summary>
        Public Shared Function UnableToModify_or_Delete_Records_Within_Previously_Revised_and_Locked_Dates() As String
            Select Case Lang
                Case Language.En
                    Return "You cannot edit or delete records from old revised and locked records . . ."
                Case Language.Ar
                    Return "لا يمكن الحذف او التعديل على بيانات فترة تم مراجعتها و اقفالها . . ."
                Case Language.Fr
                    Return "Vous ne pouvez pas modifier ou supprimer des enregistrements révisés et verrouillés. ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    Partial Public Class UserSecurityErrors
        ''' <summary>
        ''' Public parameterless constructor with an empty body. Every function in this class is
        ''' Shared, so callers reach the messages through the class name and need no instance.
        ''' </summary>
        Sub New()
        End Sub

        ''' <summary>
        ''' Permission text for saving transactions in a foreign currency; the permission check
        ''' happens elsewhere, and this only supplies the message.
        ''' </summary>
        Public Shared Function UserDoesNotHAvePermissionsForSavingForeignCurrency() As String
            Select Case Lang
                Case Language.En
                    Return "Current user does not have permissions to save transactions with foreign currency . . ."
                Case Language.Ar
                    Return "المستخدم الحالى لا يملك صلاحيات التعامل بالعملة الأجنبية  . . . "
                Case Language.Fr
                    Return "Utilisateur actuel n'est pas autorisé à enregistrer des transactions avec une devise étrangère. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Generic permission text for any check that has no more specific message in this class.
        ''' </summary>
        Public Shared Function CurrentUserDoesNotHaveRequiredPermissions_Generic() As String
            Select Case Lang
                Case Language.En
                    Return "Current user does not have required permissions . . ."
                Case Language.Ar
                    Return "المستخدم الحالى لا يملك الصلاحيات اللازمة  . . . "
                Case Language.Fr
                    Return "Utilisateur actuel n'a pas les autorisations requises. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Permission text for viewing a report. The English text speaks of the required report and
        ''' the French text of required reports in the plural, while the Arabic text refers to this
        ''' report.
        ''' </summary>
        Public Shared Function CurrentUserDoesNotHaveRequiredPermissions_View_This_Report() As String
            Select Case Lang
                Case Language.En
                    Return "Current user does not have required permissions to view required Report ..."
                Case Language.Ar
                    Return "المستخدم الحالى لا يملك الصلاحيات اللازمة لمشاهدة هذا التقرير ..."
                Case Language.Fr
                    Return "Utilisateur actuel n'a pas les autorisations requises pour afficher les rapports requis .."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

End Class
