' Supplies display captions for common data fields and a few buttons, each as a Shared function
' that reads the current Lang value and returns fixed English, Arabic or French text. Every
' function in both nested classes has the same shape: a Select Case over EnumLanguages with three
' branches and a Case Else that delegates to Keyword_Not_Specified. No state is kept here, and
' Lang is read afresh on every call, so a caption follows whatever language is active at that
' moment. Callers need no setup beyond Lang having a value, and the functions can be called in any
' order.
Imports SoftexEngine.MC_Basic
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class MC_Translation
    Partial Public Class Fields_Common_use
        ''' <summary>
        ''' Reached as MC_Translation.Fields_Common_use.Accountname() with no instance needed; with
        ''' Lang at EnumLanguages.English it returns "Account Name", and with EnumLanguages.French
        ''' it returns "Nom du compte".
        ''' </summary>
        Public Shared Function Accountname() As String
            ' Lang is evaluated on each call and nothing is cached, so a caption fetched before a
            ' language switch keeps the old language until the caller asks for it again.
            Select Case Lang
                Case EnumLanguages.English
                    Return "Account Name"
                Case EnumLanguages.Arabic
                    Return "إسم الحساب"
                Case EnumLanguages.French
                    Return "Nom du compte"
                ' Any Lang value other than the three members listed above ends up here, including
                ' enum values not handled in this Select. A language added to EnumLanguages
                ' therefore needs a new Case in every function, or it gets Keyword_Not_Specified's
                ' text for every caption.
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' CreatedBy and SavedBy are separate functions whose texts differ in all three languages
        ''' ("Created By" against "Saved by" in English), so choosing between them changes what the
        ''' user sees.
        ''' </summary>
        Public Shared Function CreatedBy() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Created By"
                Case EnumLanguages.Arabic
                    Return "تم التسجيل عن طريق"
                Case EnumLanguages.French
                    Return "Créé par"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English "Voucher No." and the French "Bon No." both end in the abbreviation "No.",
        ''' the same suffix that Mobile uses; AccountNo puts it first in French instead.
        ''' </summary>
        Public Shared Function VoucherNo() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Voucher No."
                Case EnumLanguages.Arabic
                    Return "رقم الإذن"
                Case EnumLanguages.French
                    Return "Bon No."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The name and the caption do not match: Movetext returns "Details" in English and
        ''' "Détails" in French, so a search for the on-screen word will not find this function by
        ''' name.
        ''' </summary>
        Public Shared Function Movetext() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Details"
                Case EnumLanguages.Arabic
                    Return "بيان الحركة"
                Case EnumLanguages.French
                    Return "Détails"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Returns a status word for a value rather than a column heading: "Unpaid" in English,
        ''' "Non payé" in French.
        ''' </summary>
        Public Shared Function UnPaid() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Unpaid"
                Case EnumLanguages.Arabic
                    Return "غير مسدد"
                Case EnumLanguages.French
                    Return "Non payé"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Each branch is a literal string, so changing the English "Net Value" has no effect on
        ''' the Arabic or French text; every language must be edited on its own.
        ''' </summary>
        Public Shared Function NetValue() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Net Value"
                Case EnumLanguages.Arabic
                    Return "صافى القيمة"
                Case EnumLanguages.French
                    Return "Valeur nette"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at French the result is "Nom d'utilisateur"; the apostrophe sits inside a VB
        ''' string literal, where it needs no escaping.
        ''' </summary>
        Public Shared Function UserName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "User Name"
                Case EnumLanguages.Arabic
                    Return "إسم المستخدم"
                Case EnumLanguages.French
                    Return "Nom d'utilisateur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Phone, Fax, Email and WebSite form a contact-details group with no shared code; each is
        ''' an independent Select Case with its own texts.
        ''' </summary>
        Public Shared Function Phone() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Phone"
                Case EnumLanguages.Arabic
                    Return "تليفون"
                Case EnumLanguages.French
                    Return "Téléphone"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English and French return the same text, "Fax", so a caption of "Fax" on screen does not
        ''' by itself show which of these two languages is active.
        ''' </summary>
        Public Shared Function Fax() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Fax"
                Case EnumLanguages.Arabic
                    Return "فاكس"
                Case EnumLanguages.French
                    Return "Fax"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' French uses the hyphenated "E-mail" while English uses "Email", so the two captions
        ''' differ even though they look alike.
        ''' </summary>
        Public Shared Function Email() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Email"
                Case EnumLanguages.Arabic
                    Return "بريد إليكترونى"
                Case EnumLanguages.French
                    Return "E-mail"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Website" for English and "Site du web" for French; like every function here it
        ''' takes no arguments and depends only on Lang.
        ''' </summary>
        Public Shared Function WebSite() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Website"
                Case EnumLanguages.Arabic
                    Return "موقع إليكترونى"
                Case EnumLanguages.French
                    Return "Site du web"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The name has a suffix that the caption does not: English and French both return the
        ''' single word "Importance".
        ''' </summary>
        Public Shared Function Importance_Level() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Importance"
                Case EnumLanguages.Arabic
                    Return "درجة الأهمية"
                Case EnumLanguages.French
                    Return "Importance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English branch returns the name itself, "UID", while French returns "Définition
        ''' code", so only the English caption matches the function name.
        ''' </summary>
        Public Shared Function UID() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "UID"
                Case EnumLanguages.Arabic
                    Return "كود التعريف"
                Case EnumLanguages.French
                    Return "Définition code"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The French branch returns the literal "Addresse"; the text is returned exactly as
        ''' written in each branch, with no lookup or formatting step.
        ''' </summary>
        Public Shared Function Address() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Address"
                Case EnumLanguages.Arabic
                    Return "عنوان"
                Case EnumLanguages.French
                    Return "Addresse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' DeliveryDate and DueDate are independent date captions; with Lang at French they return
        ''' "Date de livraison" and "Date d'échéance".
        ''' </summary>
        Public Shared Function DeliveryDate() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Delivery Date"
                Case EnumLanguages.Arabic
                    Return "تاريخ التسليم"
                Case EnumLanguages.French
                    Return "Date de livraison"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Only the caption is produced here; nothing in this function reads, formats or checks a
        ''' date value.
        ''' </summary>
        Public Shared Function DueDate() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Due Date"
                Case EnumLanguages.Arabic
                    Return "تاريخ الإستحقاق"
                Case EnumLanguages.French
                    Return "Date d'échéance"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' "Code" is returned for both English and French, while ItemCode, ManualCode and
        ''' AccountingCode each return longer, separate captions for their own kinds of code.
        ''' </summary>
        Public Shared Function Code() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Code"
                Case EnumLanguages.Arabic
                    Return "كود"
                Case EnumLanguages.French
                    Return "Code"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Gives the caption for a voucher's type; the French text "Type de bon" uses the same word
        ''' "bon" as VoucherNo's "Bon No." and VoucherStatus's "État du Bon".
        ''' </summary>
        Public Shared Function VoucherType() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Voucher Type"
                Case EnumLanguages.Arabic
                    Return "نوع المستند"
                Case EnumLanguages.French
                    Return "Type de bon"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Paired with SavedOn_ServerNow just below: one labels who saved a record ("Saved by"),
        ''' the other when ("Saved On").
        ''' </summary>
        Public Shared Function SavedBy() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Saved by"
                Case EnumLanguages.Arabic
                    Return "قام بالتسجيل"
                Case EnumLanguages.French
                    Return "Enregistré par"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Despite the name, only the caption is returned ("Saved On" in English, "Enregistré sur"
        ''' in French); the function reads no clock and produces no time value.
        ''' </summary>
        Public Shared Function SavedOn_ServerNow() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Saved On"
                Case EnumLanguages.Arabic
                    Return "وقت التسجيل"
                Case EnumLanguages.French
                    Return "Enregistré sur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The English and French texts end with a question mark ("Approved?", "Approuvé?"), so a
        ''' yes/no field captioned with this reads as a question.
        ''' </summary>
        Public Shared Function IsApproved() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Approved?"
                Case EnumLanguages.Arabic
                    Return "تم الموافقة؟"
                Case EnumLanguages.French
                    Return "Approuvé?"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English gives "Item Code" and French gives "Code du produit"; it is a separate literal,
        ''' not built from Code().
        ''' </summary>
        Public Shared Function ItemCode() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Item Code"
                Case EnumLanguages.Arabic
                    Return "كود الصنف"
                Case EnumLanguages.French
                    Return "Code du produit"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at English this returns "Employee Name"; the French branch returns "Employé
        ''' nom".
        ''' </summary>
        Public Shared Function EmployeeName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Employee Name"
                Case EnumLanguages.Arabic
                    Return "إسم الموظف"
                Case EnumLanguages.French
                    Return "Employé nom"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The name uses an underscore where most neighbouring functions use no separator; callers
        ''' must spell it Service_Name exactly.
        ''' </summary>
        Public Shared Function Service_Name() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Service Name"
                Case EnumLanguages.Arabic
                    Return "إسم الخدمة"
                Case EnumLanguages.French
                    Return "Nom du service"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English returns "Taxes Registeration No." and French "No.de carte d'impôt", with no
        ''' space after "No." in French; the text is shown exactly as written.
        ''' </summary>
        Public Shared Function TaxesNo() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Taxes Registeration No."
                Case EnumLanguages.Arabic
                    Return "بطاقة ضريبية"
                Case EnumLanguages.French
                    Return "No.de carte d'impôt"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' CommercialNo and TaxesNo sit next to each other as two separate registration-number
        ''' captions; neither calls the other or Number().
        ''' </summary>
        Public Shared Function CommercialNo() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Commercial License No."
                Case EnumLanguages.Arabic
                    Return "سجل تجارى"
                Case EnumLanguages.French
                    Return "No. de licence commerciale"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The caption is longer than the name: English returns "Mobile No." and French "Portable
        ''' No.".
        ''' </summary>
        Public Shared Function Mobile() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Mobile No."
                Case EnumLanguages.Arabic
                    Return "رقم المحمول"
                Case EnumLanguages.French
                    Return "Portable No."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' From_Keyword and To_Keyword give bare words ("From"/"To" in English, "Depuis"/"À" in
        ''' French) for building range labels.
        ''' </summary>
        Public Shared Function From_Keyword() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "From"
                Case EnumLanguages.Arabic
                    Return "من"
                Case EnumLanguages.French
                    Return "Depuis"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' FromDate and ToDate do not reuse these two words; they hold their own full phrases, so
        ''' editing "To" here leaves "To Date" in ToDate unchanged.
        ''' </summary>
        Public Shared Function To_Keyword() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "To"
                Case EnumLanguages.Arabic
                    Return "إلى"
                Case EnumLanguages.French
                    Return "À"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' A generic number caption that returns "No." in both English and French.
        ''' </summary>
        Public Shared Function Number() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "No."
                Case EnumLanguages.Arabic
                    Return "رقم"
                Case EnumLanguages.French
                    Return "No."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The name says bank name but the caption names an account: English "Bank Account", French
        ''' "Compte bancaire".
        ''' </summary>
        Public Shared Function BankName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Bank Account"
                Case EnumLanguages.Arabic
                    Return "ح. البنك"
                Case EnumLanguages.French
                    Return "Compte bancaire"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at French this returns "vendeur"; the text is returned exactly as written,
        ''' with no change of case.
        ''' </summary>
        Public Shared Function SalesMan() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Salesman"
                Case EnumLanguages.Arabic
                    Return "موظف المبيعات"
                Case EnumLanguages.French
                    Return "vendeur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English text abbreviates account as "A/C", giving "POS A/C Name", while French
        ''' spells it out as "Nom du compte de PDV".
        ''' </summary>
        Public Shared Function PosAccountName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "POS A/C Name"
                Case EnumLanguages.Arabic
                    Return "إسم الكاشير"
                Case EnumLanguages.French
                    Return "Nom du compte de PDV"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' As with BankName, the caption names an account rather than a name: "Cash Account" in
        ''' English, "Compte de caisse" in French.
        ''' </summary>
        Public Shared Function SafeName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Cash Account"
                Case EnumLanguages.Arabic
                    Return "ح. النقدية"
                Case EnumLanguages.French
                    Return "Compte de caisse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and French captions are identical to TransactionType's ("Transaction Type",
        ''' "Type de transaction"); only the Arabic text differs between the two functions.
        ''' </summary>
        Public Shared Function TransationDirection() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Transaction Type"
                Case EnumLanguages.Arabic
                    Return "توجيه الحركة"
                Case EnumLanguages.French
                    Return "Type de transaction"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Labels the account above another in a hierarchy; English "Parent Account Name", French
        ''' "Principal nom de compte".
        ''' </summary>
        Public Shared Function ParentAccountName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Parent Account Name"
                Case EnumLanguages.Arabic
                    Return "إسم الحساب الرئيسى"
                Case EnumLanguages.French
                    Return "Principal nom de compte"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English puts the "No." suffix last ("Account No.") while French puts it first ("No. de
        ''' compte"); each is a complete literal, so word order per language is set here.
        ''' </summary>
        Public Shared Function AccountNo() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Account No."
                Case EnumLanguages.Arabic
                    Return "رقم الحساب"
                Case EnumLanguages.French
                    Return "No. de compte"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English caption names a tree ("Accounting Tree Code") while French gives
        ''' "Comptabilité code"; the two texts are not word-for-word equivalents.
        ''' </summary>
        Public Shared Function AccountingCode() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Accounting Tree Code"
                Case EnumLanguages.Arabic
                    Return "الكود المحاسبى"
                Case EnumLanguages.French
                    Return "Comptabilité code"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns "Serial" in English and "Sériel" in French; the value this caption labels is not
        ''' produced or checked here.
        ''' </summary>
        Public Shared Function Serial() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Serial"
                Case EnumLanguages.Arabic
                    Return "مسلسل النظام"
                Case EnumLanguages.French
                    Return "Sériel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' All three captions use a slash to join two terms, e.g. "Branch/Outlet" in English and
        ''' "Branche/Magasin" in French, so one label covers both kinds of location.
        ''' </summary>
        Public Shared Function Branch_Outlet() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Branch/Outlet"
                Case EnumLanguages.Arabic
                    Return "فرع/منفذ بيع"
                Case EnumLanguages.French
                    Return "Branche/Magasin"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Contact Person" or "Personne de contact"; like every caption here, no arguments
        ''' or record data go into the result.
        ''' </summary>
        Public Shared Function ContactPerson() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Contact Person"
                Case EnumLanguages.Arabic
                    Return "الشخص المسئول"
                Case EnumLanguages.French
                    Return "Personne de contact"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' AccountStatus and VoucherStatus both return "Status" in English, so an English screen
        ''' cannot tell them apart by caption; their French texts differ ("État du compte" against
        ''' "État du Bon").
        ''' </summary>
        Public Shared Function AccountStatus() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Status"
                Case EnumLanguages.Arabic
                    Return "حالة الحساب"
                Case EnumLanguages.French
                    Return "État du compte"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Mirrors AccountStatus with the same English text; choosing between the two only changes
        ''' what Arabic and French users see.
        ''' </summary>
        Public Shared Function VoucherStatus() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Status"
                Case EnumLanguages.Arabic
                    Return "حالة المستند"
                Case EnumLanguages.French
                    Return "État du Bon"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' RemainingBalance, DueAmount and TotalPayments form a set of balance captions for payment
        ''' screens, each a separate literal per language.
        ''' </summary>
        Public Shared Function RemainingBalance() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Remaining Balance"
                Case EnumLanguages.Arabic
                    Return "رصيد متبقى"
                Case EnumLanguages.French
                    Return "Solde restant"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English word order, "Amount Due", is the reverse of the name DueAmount; French
        ''' returns "Valeur de courus".
        ''' </summary>
        Public Shared Function DueAmount() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Amount Due"
                Case EnumLanguages.Arabic
                    Return "قيمة مستحقة"
                Case EnumLanguages.French
                    Return "Valeur de courus"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Payments() returns "Payments" while this returns "Total Payments"; the two are
        ''' independent literals, not one built from the other.
        ''' </summary>
        Public Shared Function TotalPayments() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Total Payments"
                Case EnumLanguages.Arabic
                    Return "إجمالى سداد"
                Case EnumLanguages.French
                    Return "paiements totaux"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Account Type" in English and "Type de compte" in French.
        ''' </summary>
        Public Shared Function AccountType() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Account Type"
                Case EnumLanguages.Arabic
                    Return "نوع الحساب"
                Case EnumLanguages.French
                    Return "Type de compte"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic text starts with the same "ح /" account prefix that LC_Account's Arabic text
        ''' uses, while English writes the word "Account" in full.
        ''' </summary>
        Public Shared Function Expense_Account() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Expense Account"
                Case EnumLanguages.Arabic
                    Return "ح / مصروفات"
                Case EnumLanguages.French
                    Return "Compte de dépenses"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The function name is spelled Expense_Cateogry and callers must use that spelling; the
        ''' English caption it returns is "Expense Category".
        ''' </summary>
        Public Shared Function Expense_Cateogry() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Expense Category"
                Case EnumLanguages.Arabic
                    Return "تصنيف المصروف"
                Case EnumLanguages.French
                    Return "Catégorie de dépenses"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English caption keeps the "LC" abbreviation ("LC Account") while French spells the
        ''' term out as "Compte / crédit documentaire".
        ''' </summary>
        Public Shared Function LC_Account() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "LC Account"
                Case EnumLanguages.Arabic
                    Return "ح / إعتماد مستندى"
                Case EnumLanguages.French
                    Return "Compte / crédit documentaire"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Each French "(2)" caption is the matching single-quantity French word with "No./" put in
        ''' front: QtyIn gives "Entrante", so this gives "No./Entrante", while English instead
        ''' inserts "(2)" to make "Qty(2)-In".
        ''' </summary>
        Public Shared Function Qty2In() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Qty(2)-In"
                Case EnumLanguages.Arabic
                    Return "عدد/وارد"
                Case EnumLanguages.French
                    Return "No./Entrante"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Follows the same rule as Qty2In: QtyOut's French "à sortir" becomes "No./à sortir", and
        ''' the English is "Qty(2)-Out".
        ''' </summary>
        Public Shared Function Qty2Out() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Qty(2)-Out"
                Case EnumLanguages.Arabic
                    Return "عدد/منصرف"
                Case EnumLanguages.French
                    Return "No./à sortir"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' QtyIn and QtyOut give the in and out quantity captions ("Qty-In"/"Qty-Out" in English,
        ''' "Entrante"/"à sortir" in French) that the "(2)" variants above build on.
        ''' </summary>
        Public Shared Function QtyIn() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Qty-In"
                Case EnumLanguages.Arabic
                    Return "وارد"
                Case EnumLanguages.French
                    Return "Entrante"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function QtyOut() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Qty-Out"
                Case EnumLanguages.Arabic
                    Return "منصرف"
                Case EnumLanguages.French
                    Return "à sortir"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' A general quantity caption, "Qty." in English and "Quantité" in French, separate from
        ''' the in and out variants.
        ''' </summary>
        Public Shared Function Qty() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Qty."
                Case EnumLanguages.Arabic
                    Return "كمية"
                Case EnumLanguages.French
                    Return "Quantité"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Labels the amount of a transaction; English "Transaction Value", French "Valeur de
        ''' transaction".
        ''' </summary>
        Public Shared Function TransactionValue() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Transaction Value"
                Case EnumLanguages.Arabic
                    Return "قيمة الحركة"
                Case EnumLanguages.French
                    Return "Valeur de transaction"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns the same English and French text as TransationDirection; only the Arabic branch
        ''' separates the two captions.
        ''' </summary>
        Public Shared Function TransactionType() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Transaction Type"
                Case EnumLanguages.Arabic
                    Return "نوع الحركة"
                Case EnumLanguages.French
                    Return "Type de transaction"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "From Date" in English and "Partir de la date" in French, independent of
        ''' From_Keyword's text.
        ''' </summary>
        Public Shared Function FromDate() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "From Date"
                Case EnumLanguages.Arabic
                    Return "من تاريخ"
                Case EnumLanguages.French
                    Return "Partir de la date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at French this gives "jusqu'à la date", which starts in lower case, unlike
        ''' FromDate's "Partir de la date".
        ''' </summary>
        Public Shared Function ToDate() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "To Date"
                Case EnumLanguages.Arabic
                    Return "إلى تاريخ"
                Case EnumLanguages.French
                    Return "jusqu'à la date"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' CoinValue and Value_Currency_Short return identical Arabic and French strings and differ
        ''' only in English: "Amount/Currency" here, "Value/Currency" there.
        ''' </summary>
        Public Shared Function CoinValue() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Amount/Currency"
                Case EnumLanguages.Arabic
                    Return "القيمة بالعملة"
                Case EnumLanguages.French
                    Return "Valeur / Monnaie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Paired with CoinValue: that one labels the amount in the transaction's currency, this
        ''' one the amount in local currency ("Montant en monnaie locale" in French).
        ''' </summary>
        Public Shared Function Amount_Local_Currency() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Amount in Local Currency"
                Case EnumLanguages.Arabic
                    Return "القيمة بالعملة المحلية"
                Case EnumLanguages.French
                    Return "Montant en monnaie locale"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at English the result is "Value/Currency"; for Arabic or French it equals
        ''' CoinValue's result character for character.
        ''' </summary>
        Public Shared Function Value_Currency_Short() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Value/Currency"
                Case EnumLanguages.Arabic
                    Return "القيمة بالعملة"
                Case EnumLanguages.French
                    Return "Valeur / Monnaie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Manual Code" in English and "Code manuel" in French, separate from Code() and
        ''' ItemCode().
        ''' </summary>
        Public Shared Function ManualCode() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Manual Code"
                Case EnumLanguages.Arabic
                    Return "كود بحث يدوى"
                Case EnumLanguages.French
                    Return "Code manuel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' SupplierName and ClientName use the same French word order, noun then "Nom"/"nom"
        ''' ("Fournisseur Nom", "Client nom").
        ''' </summary>
        Public Shared Function SupplierName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Supplier Name"
                Case EnumLanguages.Arabic
                    Return "إسم المورد"
                Case EnumLanguages.French
                    Return "Fournisseur Nom"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Client Name" for English; its counterpart SupplierName returns "Supplier Name".
        ''' </summary>
        Public Shared Function ClientName() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Client Name"
                Case EnumLanguages.Arabic
                    Return "إسم العميل"
                Case EnumLanguages.French
                    Return "Client nom"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Differs from RemainingBalance only in the word before "Balance" in English ("Total"
        ''' against "Remaining"); each is its own literal in all three languages.
        ''' </summary>
        Public Shared Function Total_Balance() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Total Balance"
                Case EnumLanguages.Arabic
                    Return "إجمالى رصيد"
                Case EnumLanguages.French
                    Return "Solde total"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Invoices, Payments, Returns and Discounts give plural captions for groups of records,
        ''' e.g. "Factures", "Paiements", "Retours" and "Réductions" in French.
        ''' </summary>
        Public Shared Function Invoices() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Invoices"
                Case EnumLanguages.Arabic
                    Return "فواتير"
                Case EnumLanguages.French
                    Return "Factures"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Unlike TotalPayments, the English caption here is the single word "Payments".
        ''' </summary>
        Public Shared Function Payments() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Payments"
                Case EnumLanguages.Arabic
                    Return "سداد"
                Case EnumLanguages.French
                    Return "Paiements"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Returns" in English; the function name and the English caption are the same
        ''' word.
        ''' </summary>
        Public Shared Function Returns() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Returns"
                Case EnumLanguages.Arabic
                    Return "مرتجعات"
                Case EnumLanguages.French
                    Return "Retours"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at French this returns "Réductions"; any Lang outside the three handled values
        ''' still gets Keyword_Not_Specified's text.
        ''' </summary>
        Public Shared Function Discounts() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Discounts"
                Case EnumLanguages.Arabic
                    Return "خصومات"
                Case EnumLanguages.French
                    Return "Réductions"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English uses the "#" sign ("Transaction #") while French uses "Transaction No.", so the
        ''' number marker differs between the two languages.
        ''' </summary>
        Public Shared Function TransactionNumber() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Transaction #"
                Case EnumLanguages.Arabic
                    Return "رقم الحركة"
                Case EnumLanguages.French
                    Return "Transaction No."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Credit_setup, Credit_Limit and Pay_Invoices_Within are three captions for a credit
        ''' section; the French setup caption reads "Réglages du compte de crédit".
        ''' </summary>
        Public Shared Function Credit_setup() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Credit Setup"
                Case EnumLanguages.Arabic
                    Return "إعدادات حساب الإئتمان"
                Case EnumLanguages.French
                    Return "Réglages du compte de crédit"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Credit Limit" in English and "Limite de crédit" in French.
        ''' </summary>
        Public Shared Function Credit_Limit() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Credit Limit"
                Case EnumLanguages.Arabic
                    Return "الحد الإئتمانى"
                Case EnumLanguages.French
                    Return "Limite de crédit"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and French texts both end on a preposition ("Within", "dans"), so the
        ''' caption reads as the start of a phrase rather than a complete label.
        ''' </summary>
        Public Shared Function Pay_Invoices_Within() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Pay Invoices Within"
                Case EnumLanguages.Arabic
                    Return "سداد الفاتورة خلال"
                Case EnumLanguages.French
                    Return "Payer les factures dans"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The last field caption in Fields_Common_use: "Importing Contract" in English, "Contrat
        ''' d'importation" in French.
        ''' </summary>
        Public Shared Function ImportingContract() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Importing Contract"
                Case EnumLanguages.Arabic
                    Return "عقد الإستيراد"
                Case EnumLanguages.French
                    Return "Contrat d'importation"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class
    Partial Public Class ButtonFaces

        ''' <summary>
        ''' ButtonFaces holds button captions in the same Shared, Lang-driven Select Case form as
        ''' the field captions, reached as MC_Translation.ButtonFaces.Cancel_All().
        ''' </summary>
        Public Shared Function Cancel_All() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Cancel All"
                Case EnumLanguages.Arabic
                    Return "إلغاء الكل"
                Case EnumLanguages.French
                    Return "Annuler tout"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Quick Functions" in English and "Fonctions rapides" in French; like the field
        ''' captions, the text changes as soon as Lang does.
        ''' </summary>
        Public Shared Function QuickFunctions() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Quick Functions"
                Case EnumLanguages.Arabic
                    Return "وظائف سريعة"
                Case EnumLanguages.French
                    Return "Fonctions rapides"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' With Lang at French the button caption is "Aider"; the Case Else fallback to
        ''' Keyword_Not_Specified is the same as in every other function here.
        ''' </summary>
        Public Shared Function Help() As String
            Select Case Lang
                Case EnumLanguages.English
                    Return "Help"
                Case EnumLanguages.Arabic
                    Return "مساعدة"
                Case EnumLanguages.French
                    Return "Aider"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
End Class
