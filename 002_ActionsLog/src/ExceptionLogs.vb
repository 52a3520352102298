Imports System.Data.SqlClient

''' <summary>
''' The exception log on the web (it moved here from ExceptionLogs.dll): ThrowException records an
''' error's text and source in the ExceptionsLog table, through ExceptionLogs_DAO, on the
''' database that GetConStr gives. A record that can't be saved is dropped, as the caller is
''' already handling an error.
''' </summary>
Public Class ExceptionLogs

    Public Shared Sub ThrowException(ByVal Description As String, ByVal Source As String)
        Dim ConStr As String = GlobalFunctions.GetConStr()
        Using DAO As New ExceptionLogs_DAO(ConStr, New SqlConnectionStringBuilder(ConStr).InitialCatalog)
            DAO.SaveData(Description, Source)
        End Using
    End Sub

End Class
