' Supplies localized messages that report outcomes of saves, deletes, updates, imports, lookups
' and report requests. Each function reads the current Lang and returns the Arabic, US English or
' Swiss French literal, or Keyword_Not_Specified for any other value. No state is kept, so the
' text follows whatever language is in effect at each call. The values are fixed sentences with no
' placeholders. Many English and Arabic values end in spaced dots and a trailing space that the
' French values lack, so display them as returned rather than comparing them.
Imports SoftexEngine
Partial Public Class MC_Translation


    ''' <summary>
    ''' A stateless container of shared functions. The outer class also has
    ''' Keyword_Record_Deleted_Successfully_InfoMsg, whose English and French wording differs from
    ''' Record_Deleted_Successfully here. The two are not interchangeable where exact text matters.
    ''' </summary>
    Public Class InfoMessages
        Public Shared Function RecordsSavedSuccessfully() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Records saved successfully ..."
                Case Languages.Arabic
                    Return "تم تسجيل البيانات بنجاح ..."
                Case Languages.French_CH
                    ' The French sentence has no trailing dots, unlike the English and Arabic
                    ' values, so the three strings differ in length and ending beyond the
                    ' translation itself.
                    Return "Données ont été enregistrées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        Public Shared Function Record_Deleted_Successfully() As String

            Select Case Lang
                Case Languages.English_USA
                    Return "Record Deleted Successfully . . ."
                Case Languages.Arabic
                    Return "تم حذف البيان بنجاح . . . "
                Case Languages.French_CH
                    Return "Données ont été supprimées avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The "_InfoMsg" functions list Arabic first, while the others in this class list English
        ''' first. The order has no effect on the result.
        ''' </summary>
        Public Shared Function Record_Added_Successfully_InfoMsg() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "تم إضافة البيان بنجاح . . . "
                Case Languages.English_USA
                    Return "Record added successfully . . . "
                Case Languages.French_CH
                    Return "Données ont été ajoutées avec succès"
                Case Else
                    ' Calling ToString on a String returns the same text, so this fallback behaves
                    ' exactly like the ones that return Keyword_Not_Specified without it.
                    Return Keyword_Not_Specified().ToString
            End Select
        End Function


        Public Shared Function Record_Updated_Successfully_InfoMsg() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "تم تعديل البيان بنجاح . . . "
                Case Languages.English_USA
                    Return "Record updated successfully . . . "
                Case Languages.French_CH
                    Return "Données ont été modifiées avec succès"
                Case Else
                    Return Keyword_Not_Specified().ToString
            End Select
        End Function

        Public Shared Function Settings_Saved_Successfully_InfoMsg() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "تم حفظ الإعدادات بنجاح . . . "
                Case Languages.English_USA
                    Return "Settings Saved successfully . . . "
                Case Languages.French_CH
                    Return "Réglages enregistrés avec succès"
                Case Else
                    Return Keyword_Not_Specified().ToString
            End Select
        End Function


        ''' <summary>
        ''' The English text joins two statements into one string and is much longer than the
        ''' French. A layout sized for one language may cut off another.
        ''' </summary>
        Public Shared Function Record_Not_Found_InfoMsg() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "لم يتم العثور على البيان المطلوب . . ."
                Case Languages.English_USA
                    Return "Record Not Found, Unable to Locate Required Record . . . "
                Case Languages.French_CH
                    Return "Pas trouvé les données requises"
                Case Else
                    Return Keyword_Not_Specified().ToString
            End Select
        End Function

        ''' <summary>
        ''' Worded as a yes/no question in all three languages, so it can be used directly as the
        ''' text of a confirmation prompt.
        ''' </summary>
        Public Shared Function Record_Saved_What_You_Like_To_Add_Another_Record() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "تم التسجيل بنجاح، هل تريد إضافة بيان أخر؟ "
                Case Languages.English_USA
                    Return "Record added successfully, Would you like to add another one?"
                Case Languages.French_CH
                    Return "Données ont été ajoutées avec succès, vous voulez ajouter d'autres données?"
                Case Else
                    Return Keyword_Not_Specified().ToString
            End Select
        End Function

        ''' <summary>
        ''' The English text speaks of records in general, while the Arabic and French texts mention
        ''' the report itself.
        ''' </summary>
        Public Shared Function No_Data_ToDisplay_Report() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "There is no records to show . . . "
                Case Languages.Arabic
                    Return "لا يوجد بيانات لعرض التقرير . . . "
                Case Languages.French_CH
                    Return "Il n'y a pas de données pour afficher le rapport . . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Like every message here, this is a complete sentence. Appending a record name or count
        ''' after it would need its own separator.
        ''' </summary>
        Public Shared Function NoChangesInRecord_ToSave() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "There is no Changes on Current Records ..."
                Case Languages.Arabic
                    Return "لا يوجد تغير فى البيانات لحفظها ..."
                Case Languages.French_CH
                    Return "Aucun changement sur les enregistrements courants"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function FileSavedSuccessfully() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "File Saved Successfully . . ."
                Case Languages.Arabic
                    Return "تم حفظ الملف . . ."
                Case Languages.French_CH
                    Return "Fichier sauvegardé avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' Pairs with FileSavedSuccessfully as a file-related outcome message. Both use the same
        ''' Keyword_Not_Specified fallback for an unlisted Lang.
        ''' </summary>
        Public Shared Function RecordsImportedSuccessfully() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Records Imported Successfully . . ."
                Case Languages.Arabic
                    Return "تم إستيراد البيانات بنجاح . . ."
                Case Languages.French_CH
                    Return "Données importés avec succès. . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Uses a negative wording in every language, so it stays distinct from
        ''' FileSavedSuccessfully even when the dots and spacing are trimmed.
        ''' </summary>
        Public Shared Function NoDataToSaveOnFile() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "No data available to save on file . . ."
                Case Languages.Arabic
                    Return "لا يوجد بيانات معروضة لحفظها . . . "
                Case Languages.French_CH
                    Return "Donnée non disponible pour enregistrer le fichier . . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Fixed text with no amount or account in it. Any figure shown with this message has to be
        ''' added separately by whoever displays it.
        ''' </summary>
        Public Shared Function StartingBalanceUpdatedSuccessFully() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Starting Balance updated successfully . . ."
                Case Languages.Arabic
                    Return "تم تعديل رصيد أول المدة . . ."
                Case Languages.French_CH
                    Return "Démarrage de la balance mis à jour avec succès"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

End Class
