' Builds a database connection string from the SessionInfo object stored in the current web
' session under the key SessionInfo. An empty string is returned when there is no session value,
' the value's text is blank, or the DB type has no case.
Imports System.Web
Public Class WebAccess
    Public Enum EnumDBType
        MarketControl
    End Enum
    Public Class SessionInfo
        Public DbName As String = ""
        Public Server As String = ""
        ''' <summary>
        ''' New on an enum gives its zero value, MarketControl.
        ''' </summary>
        Public DBType As New EnumDBType
    End Class
    Public Shared Working_Under_WebEnvironment As Boolean = False
    Public Shared Function GetCnStr() As String
        ' Needs a live HttpContext.Current; outside a request this line throws.
        If IsNothing(HttpContext.Current.Session("SessionInfo")) = False Then
            If HttpContext.Current.Session("SessionInfo").ToString.Trim.Length > 0 Then
                Dim oSessionInfo = CType(HttpContext.Current.Session("SessionInfo"), SessionInfo)
                Dim _EnumDBType As EnumDBType = oSessionInfo.DBType
                Select Case _EnumDBType
                    Case WebAccess.EnumDBType.MarketControl
                        ' The user ID is the database name followed by user, so DbName Shop gives
                        ' User ID Shopuser.
                        Return "Data Source=" & oSessionInfo.Server & ";Persist Security Info=False;Integrated Security=false;database=" & oSessionInfo.DbName & ";User ID=" & oSessionInfo.DbName & "user;Password=" & Initilization.db.GetMCPassword(CStr(1234))
                    Case Else
                        Return ""
                End Select
            Else
                Return ""
            End If
        Else
            Return ""
        End If
    End Function
End Class
