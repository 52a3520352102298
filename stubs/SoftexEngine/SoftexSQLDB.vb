' Stand-in for the maker's engine library (SoftexEngine): the database the program works on. It
' holds the server, database, login and password that the host sets (from its settings) and
' builds the SQL Server connection string from them. No address is fixed here.
' Only the members that the project's files call, written from those callers.
Imports System.Data.SqlClient

Namespace SoftexEngine

    ''' <summary>
    ''' One SQL Server database, reached with SQL authentication. The host fills the four settings
    ''' before handing the object to the libraries.
    ''' </summary>
    Partial Public Class SoftexSQLDB

#Region "Settings"
        ''' <summary>The server, e.g. "127.0.0.1,14330" (host and port).</summary>
        Public ServerName As String = ""
        Public DatabaseName As String = ""
        Public Login As String = ""
        Public Password As String = ""
#End Region

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The connection string of this database. The callers pass the engine's key with it.
        ''' </summary>
        Public Function ExposeDbCnString(ByVal Key As Integer) As String
            Dim Cn As New SqlConnectionStringBuilder
            With Cn
                .DataSource = ServerName
                .InitialCatalog = DatabaseName
                .IntegratedSecurity = False
                .UserID = Login
                .Password = Password
                .PersistSecurityInfo = False
            End With
            Return Cn.ConnectionString
        End Function

        ''' <summary>The password of the MC databases' logins, as the host set it.</summary>
        Public Function GetMCPassword(ByVal Key As String) As String
            Return Password
        End Function

    End Class

End Namespace
