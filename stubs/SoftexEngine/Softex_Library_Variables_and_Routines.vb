' Stand-in for the maker's engine library (SoftexEngine), which can't be had.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    ''' <summary>
    ''' The user-interface language. Every spelling the callers use stands here with the number
    ''' the code implies: 0 Arabic, 1 English, 3 French.
    ''' </summary>
    Public Enum Languages
        Arabic = 0
        Arabic_ = 0
        English = 1
        English_USA = 1
        French = 3
        French_CH = 3
    End Enum

    ''' <summary>The session globals and routines of the engine.</summary>
    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Language"
        ''' <summary>The current user-interface language.</summary>
        Public Lang As Languages = Languages.Arabic

        Public Enum EnumLanguages
            Arabic = 0
            English = 1
            French = 3
        End Enum

        Public Enum Language
            Ar = 0
            En = 1
            Fr = 3
        End Enum

        Public Enum Langauges
            Arabic = 0
            English = 1
            French = 3
        End Enum

        Public Enum ELang
            Arabic = 0
            English = 1
            French = 3
        End Enum

        Public Enum SupportedLanguage
            Arabic = 0
            English = 1
            French = 3
        End Enum
#End Region

    End Module

End Namespace
