' Stand-in for the maker's engine library (SoftexEngine): the rest of SoftexSQLDB that 003 calls
' (the class's settings and connection string are in SoftexSQLDB.vb): a database made from a
' connection string, its name, stored-procedure commands, and quick reads.
' Only the members that the project's files call, written from those callers.
Imports System.Data.SqlClient

Namespace SoftexEngine

    Partial Public Class SoftexSQLDB

#Region "From a connection string"
        ''' <summary>The database a connection string names (server, database, login and password).</summary>
        Public Sub New(ByVal ConStr As String)
            Dim B As New SqlConnectionStringBuilder(ConStr)
            ServerName = B.DataSource
            DatabaseName = B.InitialCatalog
            Login = B.UserID
            Password = B.Password
        End Sub

        ''' <summary>The database's name.</summary>
        Public Function GetDBName() As String
            Return DatabaseName
        End Function
#End Region

#Region "Stored procedures"
        ''' <summary>
        ''' A command that runs the stored procedure ProcName on this database (its own connection,
        ''' not yet open). WithNewCode adds the Int output parameter @newcode, which the Add
        ''' procedures set to the new row's serial. Option1, Option3 and Option4 are the engine's
        ''' other switches; the procedures of this project take nothing from them.
        ''' </summary>
        Public Function GetCommand(ByVal ProcName As String, ByVal Option1 As Boolean, ByVal WithNewCode As Boolean, ByVal Option3 As Boolean, ByVal Option4 As Boolean) As SqlCommand
            Return GetCommand(ProcName, New SqlConnection(ExposeDbCnString(1234)), Nothing, Option1, WithNewCode, Option3, Option4)
        End Function

        ''' <summary>As above, on the caller's connection.</summary>
        Public Function GetCommand(ByVal ProcName As String, ByVal Cn As SqlConnection, ByVal Option1 As Boolean, ByVal WithNewCode As Boolean, ByVal Option3 As Boolean, ByVal Option4 As Boolean) As SqlCommand
            Return GetCommand(ProcName, Cn, Nothing, Option1, WithNewCode, Option3, Option4)
        End Function

        ''' <summary>As above, on the caller's connection and transaction.</summary>
        Public Function GetCommand(ByVal ProcName As String, ByVal Cn As SqlConnection, ByVal Trans As SqlTransaction, ByVal Option1 As Boolean, ByVal WithNewCode As Boolean, ByVal Option3 As Boolean, ByVal Option4 As Boolean) As SqlCommand
            Dim Cmd As New SqlCommand(ProcName, Cn, Trans)
            Cmd.CommandType = CommandType.StoredProcedure
            If WithNewCode Then Cmd.Parameters.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            Return Cmd
        End Function
#End Region

#Region "Quick reads"
        ''' <summary>The rows of a select, as a reader that closes its connection when it is closed.</summary>
        Public Function GetData(ByVal SelectSql As String) As SqlDataReader
            Dim Cn As New SqlConnection(ExposeDbCnString(1234))
            Dim Cmd As New SqlCommand(SelectSql, Cn)
            Cn.Open()
            Return Cmd.ExecuteReader(CommandBehavior.CloseConnection)
        End Function

        ''' <summary>
        ''' The text of one field of the first row a table gives under a where clause (WhereSql
        ''' starts with " where "); "" when there is no such row.
        ''' </summary>
        Public Function GetDbStr(ByVal FieldName As String, ByVal TableName As String, ByVal WhereSql As String) As String
            Using Cn As New SqlConnection(ExposeDbCnString(1234))
                Using Cmd As New SqlCommand("select " & FieldName & " from " & TableName & " " & WhereSql, Cn)
                    Cn.Open()
                    Dim V As Object = Cmd.ExecuteScalar
                    Cn.Close()
                    If V Is Nothing OrElse IsDBNull(V) Then Return ""
                    Return CStr(V)
                End Using
            End Using
        End Function
#End Region

    End Class

End Namespace
