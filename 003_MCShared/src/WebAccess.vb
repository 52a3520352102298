' Picks a connection string for the shared code: a non-blank Windows-set value wins, otherwise the
' value stored in the current web session.
Imports System.Web

Public Class WebAccess
    Public Shared ConStr_Windows_Usage As String

    Public Shared Working_Under_WebEnvironment As Boolean = False

    Friend Shared Function GetCnStr() As String

        If Not IsNothing(ConStr_Windows_Usage) AndAlso ConStr_Windows_Usage.Trim.Length > 0 Then
            Return ConStr_Windows_Usage
        Else
            Return WebConStr
        End If
    End Function


    Public Shared Property WebConStr As String
        Get
            ' Needs a live HttpContext with a session. A missing or blank "constr" entry yields an
            ' empty string rather than Nothing.
            If Not IsNothing(HttpContext.Current.Session("constr")) AndAlso HttpContext.Current.Session("constr").ToString.Trim.Length > 0 Then
                Return HttpContext.Current.Session("constr").ToString
            End If
            Return ""
        End Get
        Set(ByVal value As String)
            HttpContext.Current.Session("constr") = value
        End Set
    End Property

End Class
