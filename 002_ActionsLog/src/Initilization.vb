' Holds the database object, Scode, user name and action-type table shared by the library as
' module-wide fields. Initialize_EventsLog replaces all four, and MainClass's constructor replaces
' the same fields and resets the table to an empty one.
Imports System.Reflection
Imports SoftexEngine

Public Module Initilization
    Friend db As New SoftexSQLDB()
    Friend Scode As Integer = -1
    Friend UserName As String = "UserName"
    Friend ReadOnly DefaultLang As Languages = Languages.Arabic
    Friend actionTypeTbl As DataTable

    ''' <summary>The languages as FrmSecurityRawData compares them with Lang (the numbers of Languages).</summary>
    Public Enum appLanguage
        Arabic = Languages.Arabic
        English = Languages.English
    End Enum

    Public Sub Initialize_EventsLog(ByVal _DB As SoftexSQLDB, ByVal _SCode As Integer, ByVal _Username As String, _actionTypeTbl As DataTable)
        db = _DB
        Scode = _SCode
        UserName = _Username
        actionTypeTbl = _actionTypeTbl
    End Sub
End Module
