' Keeps an English-reports flag defaulting to False, while PrintEnReports returns False regardless
' of it.
Option Strict On
Option Explicit On

Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Softex_Library_Constants


Public Module LanguageSupport

    Friend EnReports As Boolean = False

    Public Function PrintEnReports() As Boolean
        Return False
    End Function

End Module
