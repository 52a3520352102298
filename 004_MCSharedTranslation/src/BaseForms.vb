' Supplies localized captions for shared form elements: a special tools menu, system help, and the
' key-bound commands Esc and F1 through F5. Each shared function reads the current Lang value at
' call time and picks the Arabic, US English or Swiss French literal through a Select Case.
' Nothing is cached, so a caption fetched before a language change keeps the old text until it is
' fetched again. Any other Lang value falls through to Keyword_Not_Specified on the outer
' MC_Translation class.
Imports SoftexEngine
Partial Public Class MC_Translation


    ''' <summary>
    ''' Holds only shared functions and no fields, so callers use BaseForms.Name() directly without
    ''' creating an instance.
    ''' </summary>
    Public Class BaseForms
        Public Shared Function Special_Tools_Menu() As String

            ' The three Case values are distinct, so their order has no effect. Supporting another
            ' language means adding a Case to every function in this class, or that language gets
            ' the fallback text.
            Select Case Lang
                Case Languages.Arabic
                    Return "وظائف خاصة"
                Case Languages.English_USA
                    Return "Special Tools Menu"
                Case Languages.French_CH
                    Return "Outils spéciaux Menu"
                Case Else
                    ' Resolves to the shared Keyword_Not_Specified of the enclosing MC_Translation
                    ' class, which a nested class can call unqualified. Later functions in this
                    ' class call the same method with the class name written out.
                    Return Keyword_Not_Specified()
            End Select
        End Function


        Public Shared Function System_Help() As String

            Select Case Lang
                Case Languages.Arabic
                    Return "مساعدة النظام"
                Case Languages.English_USA
                    Return "System Help"
                Case Languages.French_CH
                    Return "Système d'aide"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        Public Shared Function Exit_Screen_Esc() As String


            Select Case Lang
                Case Languages.Arabic
                    ' Every variant keeps the key name in Latin letters after an equals sign, so
                    ' the key shown is the same whichever language the label is in.
                    Return "إغلاق الشاشة = Esc"
                Case Languages.English_USA
                    Return "Exit Screen = ESC"
                Case Languages.French_CH
                    Return "Fermer l'écran = ESC"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' F1 through F5 follow the same "label = key" layout as Exit_Screen_Esc. Only the text
        ''' before the equals sign changes with the language.
        ''' </summary>
        Public Shared Function Add_New_F1() As String

            Select Case Lang
                Case Languages.Arabic
                    Return "إضافة جديد = F1"
                Case Languages.English_USA
                    Return "Add New = F1"
                Case Languages.French_CH
                    Return "Ajouter nouveau = F1"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        Public Shared Function Save_F2() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "حفظ التعديلات = F2"
                Case Languages.English_USA
                    Return "Save Changes = F2"
                Case Languages.French_CH
                    Return "Enregistrer changements = F2"
                Case Else
                    ' Qualified with the outer class name, but this is the same method as the
                    ' unqualified Keyword_Not_Specified calls above, so behaviour is identical.
                    Return MC_Translation.Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Find_F3() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "بحث = F3"
                Case Languages.English_USA
                    Return "Find = F3"
                Case Languages.French_CH
                    Return "Trouver = F3"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Delete_F4() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "حذف = F4"
                Case Languages.English_USA
                    Return "Delete = F4"
                Case Languages.French_CH
                    Return "Effacer = F4"
                Case Else
                    Return MC_Translation.Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function Referesh_F5() As String
            Select Case Lang
                Case Languages.Arabic
                    Return "تحديث البيانات = F5"
                Case Languages.English_USA
                    Return "Refresh = F5"
                Case Languages.French_CH
                    ' This French value ends with a space after F5 and the other two do not, so
                    ' length or equality checks on this caption give different results by
                    ' language.
                    Return "Rafraîchir = F5 "
                Case Else
                    Return MC_Translation.Keyword_Not_Specified()
            End Select
        End Function
    End Class

End Class
