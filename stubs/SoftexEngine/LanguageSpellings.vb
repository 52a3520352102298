' Stand-in for the maker's engine library (SoftexEngine): the other spellings of the language
' enum that the callers compare with Lang (same numbers as Languages: 0 Arabic, 1 English).
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Language spellings"
        Public Enum EnumLang
            Arabic = 0
            Ar_EG = 0
            English = 1
            En_US = 1
        End Enum

        Public Enum EnumLanguage
            Arabic = 0
            English = 1
        End Enum
#End Region

    End Module

End Namespace
