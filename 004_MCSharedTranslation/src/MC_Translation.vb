' Forms the outer translation class. It holds general keywords, prompts, and main-window and
' update messages. It also defines Keyword_Not_Specified, the fallback that most lookups in these
' files return when Lang is not Arabic, US English or Swiss French. Each function reads Lang at
' call time and returns a literal, so no state is kept. Keyword_Not_Specified ends the fallback
' chain with an empty string, so most lookups return empty text for an unlisted language.
' Get_LanguageName and Mainfrm_ConfirmLanguageChange compose their result from more than one
' lookup instead of returning one literal.
Imports SoftexEngine
Partial Public Class MC_Translation

    ''' <summary>
    ''' The values end in one space, so text appended after them is separated.
    ''' </summary>
    Public Shared Function Keyword_SetupDefinitions_Space() As String
        Select Case Lang
            Case Languages.Arabic
                Return "إعدادات "
            Case Languages.English_USA
                Return "Setup "

            Case Languages.French_CH
                Return "Réglages "
            Case Else
                ' The fallback from Keyword_Not_Specified has no trailing space, so text appended
                ' after it is not separated the way it is after the three listed values.
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Serves as the shared fallback for the other translation functions. Its own Case Else returns
    ''' a literal instead of calling itself, which stops the chain from recursing without end when
    ''' Lang is unlisted.
    ''' </summary>
    Public Shared Function Keyword_Not_Specified() As String
        Select Case Lang
            Case Languages.Arabic
                Return "غير محدد"

            Case Languages.English_USA
                Return "Not Specified"

            Case Languages.French_CH
                Return "Pas specifié"
            Case Else
                ' Example: with a Lang outside the three listed values, BaseForms.Save_F2 reaches
                ' its Case Else, calls this function and returns this empty string.
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' Close to AccountingModule_CurrentOpenedAccountingBook: the Arabic values match, but the
    ''' English and French differ. Swapping one for the other changes the visible text.
    ''' </summary>
    Public Shared Function Keyword_Current_Accounting_File() As String
        Select Case Lang
            Case Languages.Arabic
                Return "ملف الحسابات الحالى"
            Case Languages.English_USA
                Return "Active Accounting Book"
            Case Languages.French_CH
                Return "Fichier comptable actuel"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Returns a complete error sentence ending in an exclamation mark, so it needs nothing
    ''' appended.
    ''' </summary>
    Public Shared Function KeyWord_Please_Enter_Values_In_numbers_Only() As String
        Select Case Lang
            Case Languages.Arabic
                Return "رجاء إدخال القيمة بالأرقام فقط !"
            Case Languages.English_USA
                Return "Please enter values in numbers only !"
            Case Languages.French_CH
                Return "SVP, Entrez une valeur numérique seulement !"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Only the verb phrase, with no trailing space or field name. A full prompt needs both added,
    ''' for example Keyword_PleaseEnter() &amp; " " &amp; Fields_Common_use.Amount() gives "Please
    ''' Enter Amount" in English.
    ''' </summary>
    Public Shared Function Keyword_PleaseEnter() As String
        Select Case Lang
            Case Languages.Arabic
                Return "برجاء إدخال"
            Case Languages.English_USA
                Return "Please Enter"
            Case Languages.French_CH
                Return "SVP, Entrez"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Keyword_SettingsWasUpdatedSuccessfully has the same French text but different English and
    ''' Arabic wording, and InfoMessages.Settings_Saved_Successfully_InfoMsg is a third variant.
    ''' Pick one where the exact text matters.
    ''' </summary>
    Public Shared Function Keyword_SettingsUpdatesSuccessfully() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تم تعديل الإعدادات"
            Case Languages.English_USA
                Return "Settings Updated successfully"
            Case Languages.French_CH
                Return "Réglages Mise à jour avec succès"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' A statement rather than a question, so it only reports the requirement and gives the user no
    ''' choice to make.
    ''' </summary>
    Public Shared Function Keyword_YouMustHaveInternetConnectionToUseThisFeature() As String
        Select Case Lang
            Case Languages.Arabic
                Return "لا بد من الإتصال بالإنترنت لتشغيل هذه الخاصية . . . "
            Case Languages.English_USA
                Return "You must have internet connectivity to use this feature . . . "
            Case Languages.French_CH
                Return "Il doit se connecter à Internet pour utiliser cette fonctionnalité..."
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    ''' <summary>
    ''' The English and Arabic values begin with a space, so appending them to a name leaves a gap,
    ''' for example a name followed by " Not Found". The fallback here is an empty string written
    ''' directly, not Keyword_Not_Specified.
    ''' </summary>
    Public Shared Function Keyword_NotFoundInSystem() As String
        Select Case Lang
            Case Languages.Arabic
                Return " غير مسجل بالنظام"
            Case Languages.English_USA
                Return " Not Found"
            Case Languages.French_CH
                Return "Pas trouvé"
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' Takes two languages: Lang chooses the language the name is written in, and _Language chooses
    ''' which language is named. Only English_USA and Arabic have an outer Case, so with any other
    ''' Lang neither block runs and control reaches the final Return.
    ''' </summary>
    Public Shared Function Get_LanguageName(ByVal _Language As Languages) As String
        Select Case Lang
            Case Languages.English_USA
                Select Case _Language
                    Case Languages.Arabic
                        Return "Arabic"
                    Case Languages.English_USA
                        Return "English"
                    Case Languages.French_CH
                        Return "French"
                End Select
            ' Example: Lang = Arabic and _Language = English_USA returns the Arabic word for
            ' English from this block.
            Case Languages.Arabic
                Select Case _Language
                    Case Languages.Arabic
                        Return "العربية"
                    Case Languages.English_USA
                        Return "الإنجليزية"
                    Case Languages.French_CH
                        Return "الفرنسية"
                End Select
        End Select

        ' Reached whenever no inner Case returned: Lang is French_CH or unlisted, or _Language is
        ' unlisted. With Lang = French_CH this returns "Pas specifié" whatever _Language is.
        Return Keyword_Not_Specified()
    End Function


    ''' <summary>
    ''' Unlike the other lookups, this never falls back to Keyword_Not_Specified. Every branch,
    ''' including Case Else, returns a mark, so the result is never empty. Only Arabic gets the
    ''' Arabic question mark.
    ''' </summary>
    Public Shared Function Keyword_QuestionMark() As String
        Select Case Lang
            Case Languages.English_USA
                Return "?"
            Case Languages.Arabic
                Return "؟"
            Case Languages.French_CH
                Return "?"
            Case Else
                Return "?"
        End Select
    End Function


    ''' <summary>
    ''' The text ends after the verb, with no option name or question mark. A full question needs
    ''' both added, for example the prefix, a space, the option name and Keyword_QuestionMark()
    ''' gives "Do you want to Disable X?" in English.
    ''' </summary>
    Public Shared Function Keyword_ConfirmDisableOptionQuestion() As String
        Select Case Lang
            Case Languages.English_USA
                Return "Do you want to Disable"
            Case Languages.Arabic
                Return "هل تريد إلغاء"
            Case Languages.French_CH
                Return "Voulez-vous désactiver"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    ''' <summary>
    ''' The same open-ended form as Keyword_ConfirmDisableOptionQuestion, so it is completed the
    ''' same way.
    ''' </summary>
    Public Shared Function Keyword_ConfirmEnableOptionQuestion() As String
        Select Case Lang
            Case Languages.English_USA
                Return "Do you want to Enable"
            Case Languages.Arabic
                Return "هل تريد تشغيل"
            Case Languages.French_CH
                Return "Voulez-vous activer"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Also open-ended: it has no object and no question mark, so the thing to apply must be added
    ''' after it.
    ''' </summary>
    Public Shared Function Keyword_Do_you_want_to_apply() As String
        Select Case Lang
            Case Languages.English_USA
                Return "Do you want to Apply"
            Case Languages.Arabic
                Return "هل تريد تطبيق"
            Case Languages.French_CH
                Return "Voulez-vous d'appliquer"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    Public Shared Function Keyword_SettingsWasUpdatedSuccessfully() As String
        Select Case Lang
            Case Languages.English_USA
                Return "Settings was Updated Successfully"
            Case Languages.Arabic
                Return "تم تعديل الإعدادات . . . "
            Case Languages.French_CH
                Return "Réglages Mise à jour avec succès"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Unlike the open-ended questions above, this one is complete and already ends in a question
    ''' mark, so appending Keyword_QuestionMark would double it.
    ''' </summary>
    Public Shared Function Keyword_ConfirmDeleteAllFields() As String
        Select Case Lang
            Case Languages.English_USA
                Return "Confirm Deleting All Fields ?"
            Case Languages.Arabic
                Return "تأكيد حذف كل الحقول ؟"
            Case Languages.French_CH
                Return "Confirmer Suppression Tous les champs ?"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Both KeyWord_Yes and KeyWord_No fall back to Keyword_Not_Specified, so with an unlisted Lang
    ''' both return the same empty text and cannot be told apart.
    ''' </summary>
    Public Shared Function KeyWord_Yes() As String
        Select Case Lang
            Case Languages.Arabic
                Return "نعم"
            Case Languages.English_USA
                Return "Yes"
            Case Languages.French_CH
                Return "Oui"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    Public Shared Function KeyWord_No() As String
        Select Case Lang
            Case Languages.Arabic
                Return "لا"
            Case Languages.English_USA
                Return "No"
            Case Languages.French_CH
                Return "Non"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    Public Shared Function Keyword_SalesTaxes() As String
        Select Case Lang
            Case Languages.Arabic
                Return "ضريبة مبيعات"
            Case Languages.English_USA
                Return "Sales Tax"
            Case Languages.French_CH
                Return "Vente taxe"
            Case Else
                Return Keyword_Not_Specified().ToString
        End Select
    End Function

    ''' <summary>
    ''' Pairs with Keyword_PurchasesActivity as a parallel label. Both apply ToString to the
    ''' fallback, which leaves the text unchanged.
    ''' </summary>
    Public Shared Function Keyword_SalesActivity() As String
        Select Case Lang
            Case Languages.Arabic
                Return "حركة مبيعات"
            Case Languages.English_USA
                Return "Sales Activity"
            Case Languages.French_CH
                Return "Vente activité"
            Case Else
                Return Keyword_Not_Specified().ToString
        End Select
    End Function

    Public Shared Function Keyword_PurchasesActivity() As String
        Select Case Lang
            Case Languages.Arabic
                Return "حركة مشتريات"
            Case Languages.English_USA
                Return "Purchasing Activity"
            Case Languages.French_CH
                Return "Achats Activité"
            Case Else
                Return Keyword_Not_Specified().ToString
        End Select
    End Function

    ''' <summary>
    ''' The outer-class counterpart of InfoMessages.Record_Deleted_Successfully, with different
    ''' English and French wording, so the same event can read differently depending on which one is
    ''' called.
    ''' </summary>
    Public Shared Function Keyword_Record_Deleted_Successfully_InfoMsg() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تم حذف البيان بنجاح . . . "
            Case Languages.English_USA
                Return "Record deleted successfully . . . "
            Case Languages.French_CH
                Return "Enregistrement supprimé avec succès . . ."
            Case Else
                Return Keyword_Not_Specified().ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns an empty string directly in Case Else instead of calling Keyword_Not_Specified. For
    ''' an unlisted Lang the result is the same, because that function also returns empty text then.
    ''' MainFrm_ConfirmSystemClosing asks a similar question without the product name.
    ''' </summary>
    Public Shared Function Mainfrm_mainfrm_Closing() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تأكيد إغلاق النظام؟؟"
            Case Languages.English_USA
                Return "Are you sure you want to Exit Zallevex Marekt Control ?"
            Case Languages.French_CH
                Return "Voulez-vous vraiment quitter ce système ?"
            Case Else
                Return ""

        End Select
    End Function

    ''' <summary>
    ''' Both clauses are in one string, so the warning about closing every open screen is shown
    ''' together with the confirmation question.
    ''' </summary>
    Public Shared Function Mainfrm_mnuclosecurrentbook_Click_ConfirmClosing() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تأكيد إغلاق ملف الحسابات الحالى ؟ ، برجاء العلم ان النظام سيقوم بإغلاق كل الشاشات المفتوحه ؟"
            Case Languages.English_USA
                Return "Confirm Closing Current Account File ? Closing Now will close all currently opened screens ?"
            Case Languages.French_CH
                Return "Confirmer fermer du fichier de compte courant? Fermer maintenant ferme tous les écrans actuellement ouverts?"
            Case Else
                Return Keyword_Not_Specified()

        End Select
    End Function

    ''' <summary>
    ''' Builds the prompt from a fixed prefix plus Get_LanguageName(_TargetLanguage), which is the
    ''' target's name written in the current interface language. There is no Case Else, so for an
    ''' unlisted Lang nothing is appended and the builder returns an empty string.
    ''' </summary>
    Public Shared Function Mainfrm_ConfirmLanguageChange(ByVal _TargetLanguage As Languages) As String
        Dim Message_Sb As New Text.StringBuilder
        Select Case Lang
            Case Languages.Arabic
                Message_Sb.Append("تأكيد تغيير لغة النظام إلى : ").Append(Get_LanguageName(_TargetLanguage))
            Case Languages.English_USA
                ' The English prefix has no space after the colon. With Lang = English_USA and
                ' target Arabic, the result is "Confirm Changing System interface language to
                ' :Arabic".
                Message_Sb.Append("Confirm Changing System interface language to :").Append(Get_LanguageName(_TargetLanguage))
            Case Languages.French_CH
                ' With Lang = French_CH, Get_LanguageName has no French block and returns "Pas
                ' specifié", so this message ends in ":Pas specifié" whatever the target is.
                Message_Sb.Append("Confirmer Changer la langue de l'interface du système pour:").Append(Get_LanguageName(_TargetLanguage))
        End Select
        Return Message_Sb.ToString
    End Function

    Public Shared Function MainFrm_CompanyName() As String
        Select Case Lang
            Case Languages.Arabic
                Return "الإسم الرسمى للمنشأة"
            Case Languages.English_USA
                Return "Organization Name"
            Case Languages.French_CH
                Return "Organisation nom"
            Case Else
                ' Like the other MainFrm labels below, this returns an empty string directly in
                ' Case Else. That matches what Keyword_Not_Specified would give for an unlisted
                ' Lang.
                Return ""
        End Select
    End Function

    Public Shared Function MainFrm_CompanySocialInsuranceNo() As String
        Select Case Lang
            Case Languages.Arabic
                Return "الرقم التأمينى للمنشأة"
            Case Languages.English_USA
                Return "Organization Social Insurance No."
            Case Languages.French_CH
                Return "Organisation No. d'assurance sociale"
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' This is a label for a default text value, not a message, so it is a noun phrase with no
    ''' ending punctuation.
    ''' </summary>
    Public Shared Function MainFrm_GetAttendanceMachines_Import_Default_Text() As String
        Select Case Lang
            Case Languages.Arabic
                Return "بند الملاحظات الإفتراضى عند إستيراد حركات من ماكينات الحضور و الإنصراف"
            Case Languages.English_USA
                Return "Default description for transactions imported from Attendance Machines"
            Case Languages.French_CH
                Return "Description par défaut pour les transactions importées de Machines de présence"
            Case Else
                Return ""
        End Select
    End Function

    Public Shared Function MainFrm_ConfirmSystemClosing() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تأكيد الخروج من النظام ؟"
            Case Languages.English_USA
                Return "Are you sure you want to Exit ?"
            Case Languages.French_CH
                Return "Voulez-vous vraiment quitter ? "
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' A statement with no question, so it suits an information box. The English and Arabic
    ''' versions end with trailing dots and a space.
    ''' </summary>
    Public Shared Function MainFrm_There_is_No_Updates() As String
        Select Case Lang
            Case Languages.Arabic
                Return "لا يوجد نظام أحدث من الإصدار الحالى . . . "
            Case Languages.English_USA
                Return "The software is up to date, there are no available Updates for now . . ."
            Case Languages.French_CH
                Return "Le logiciel est à jour, Aucune mise à jour disponible pour le moment. . ."
            Case Else
                Return ""
        End Select
    End Function

    Public Shared Function MainFrm_Please_Close_All_Screens_Before_Updating() As String
        Select Case Lang
            Case Languages.Arabic
                Return "لا بد من إغلاق جميع الشاشات أولا قبل بدء التحديث . . . ."
            Case Languages.English_USA
                Return "Please Close all system screens before updating . . . "
            Case Languages.French_CH
                Return "Fermez tous les écrans du système avant la mise à jour. . ."
            Case Else
                Return ""
        End Select
    End Function


    ''' <summary>
    ''' Worded as a yes/no question in all three languages. Unlike the other MainFrm functions
    ''' around it, it falls back to Keyword_Not_Specified rather than an empty string.
    ''' </summary>
    Public Shared Function MainFrm_Confirm_Connecting_To_Retreive_BackGrounds() As String
        Select Case Lang
            Case Languages.Arabic
                Return "سوف يقوم النظام بالإتصال بموقع شركة أكمي للبحث عن التصميمات المتاحة للخلفيات ، موافق ؟"
            Case Languages.English_USA
                Return "Please confirm connecting to Zallevex Online Servers in order to download available backgrounds ?"
            Case Languages.French_CH
                Return "Confirmez la connexion aux serveurs en ligne de la société Zallevex afin de télécharger les fonds disponibles?"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    ''' <summary>
    ''' Asks only for the value. KeyWord_Please_Enter_Values_In_numbers_Only provides the matching
    ''' error text if the entry is not a number.
    ''' </summary>
    Public Shared Function MainFrm_Please_Enter_Delivery_Charge_for_POS_Screen() As String
        Select Case Lang
            Case Languages.Arabic
                Return "رجاء إدخال قيمة رسوم التوصيل للمنازل المطلوب إضافتها على شاشات البيع . . ."
            Case Languages.English_USA
                Return "Please Enter the delivery Charge Value you want to apply on POS Screens"
            Case Languages.French_CH
                Return "Entrez livraison Valeur de charge que vous souhaitez appliquer sur les écrans de PDV . . ."
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    Public Shared Function MainFrm_POS_Settings_Updated_Please_Restart_POS_Screens() As String
        Select Case Lang
            Case Languages.Arabic
                Return "تم تعديل الإعدادات ، برجاء إعادة تشغيل شاشات البيع لتطبيق التعديلات . . . "
            Case Languages.English_USA
                Return "Settings updated, please restart all POS Screens to apply the new configuration . . . "
            Case Languages.French_CH
                Return "Réglages mis à jour,Redémarrez tous les écrans de PDV pour appliquer la nouvelle configurat..."
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    ''' <summary>
    ''' The same Arabic text as Keyword_Current_Accounting_File, but different English and French
    ''' wording, so the caption depends on which function is called.
    ''' </summary>
    Public Shared Function AccountingModule_CurrentOpenedAccountingBook() As String
        Select Case Lang
            Case Languages.Arabic
                Return "ملف الحسابات الحالى"
            Case Languages.English_USA
                Return "Current Accounting Book"
            Case Languages.French_CH
                Return "Fichiers comptables actuels"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

    Public Shared Function AccountingModule_Please_Close_CurrentAccBook_Before_Opening_New_One() As String
        Select Case Lang
            Case Languages.Arabic
                Return "هناك ملف محاسبى مفتوح ، لا بد من غلق الملف المحاسبى الحالى أولا قبل فتح ملف أخر . .  ."
            Case Languages.English_USA
                Return "Please close the Currently opened Accounting Book before Attemping to open another Book . . . "

            Case Languages.French_CH
                Return "Fermez le fichier Comptabilité actuellement ouvert avant d'essayer d'ouvrir un autre fichier. . ."
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    ''' <summary>
    ''' Worded as a question awaiting consent, unlike
    ''' AutoUpdate_Critical_Updates_Must_Be_Installed_Now, which states that the update starts now.
    ''' Only this one fits a yes/no prompt.
    ''' </summary>
    Public Shared Function AutoUpdate_Confirm_Installing_of_OptionalUpdates() As String
        Select Case Lang
            Case Languages.Arabic
                Return "يوجد إصدار أحدث للنظام ، هل تريد التحديث الأن ؟ "
            Case Languages.English_USA
                Return "There are optional udpates available, would you like to install them now ?"
            Case Languages.French_CH
                Return "Des mises à jour facultatives sont disponibles, souhaitez-vous les installer maintenant ?"
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function


    ''' <summary>
    ''' A statement with no question, so it can only inform the user. All three variants say the
    ''' update begins now rather than offering a choice.
    ''' </summary>
    Public Shared Function AutoUpdate_Critical_Updates_Must_Be_Installed_Now() As String
        Select Case Lang
            Case Languages.Arabic
                Return "يوجد تحديث حيوى للنظام سوف يتم تشغيله الأن . . ."
            Case Languages.English_USA
                Return "Your System must be updated to match the recent upgrades, The autoupdate will start now . . ."
            Case Languages.French_CH
                Return "Il y a une modernisation vitale du système sera lancé maintenant . . ."
            Case Else
                Return Keyword_Not_Specified()
        End Select
    End Function

End Class
