' Stand-in for the maker's engine library (SoftexEngine): the lookup-table caches kept on disk.
' A cached table is a file <name>.dat beside the program; keysfile.xml holds, per cache, the key
' the copy was taken under. The server keeps each table's current key in its SyncKeys table
' (a stored procedure UpdateKey_<table> changes it when the table's data changes), so a copy is
' reloaded when the server's key moved on (or when the table has no key), and read from disk
' otherwise or when the server can't be reached. Only the members that the project's files call, written from those callers.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Security.Cryptography
Imports System.Windows.Forms

Namespace SoftexEngine

    ''' <summary>
    ''' One lookup table cached on disk: the rows a select gives, reloaded from the server only when
    ''' the table's key on the server changed (or when the caller forces it).
    ''' </summary>
    Public Class SoftexSyncClass

#Region "Members"
        ''' <summary>How the copy on disk is kept: plain XML, or encrypted.</summary>
        Public Enum EnumEncryptionMethod
            None = 0
            Encrypted = 1
        End Enum

        ''' <summary>When True, every load is written to SyncLog.txt beside the program (shared by all caches).</summary>
        Public Shared EnableLogging As Boolean = False

        Public EncryptionMethod As EnumEncryptionMethod = EnumEncryptionMethod.None

        Private ReadOnly TableName As String
        Private ReadOnly ConStr As String
        Private ReadOnly SelectSql As String
        Private ReadOnly CacheName As String
#End Region

        ''' <summary>
        ''' TableName_ is the table whose key is watched; SelectSql_ the rows kept; Alias_ (when not
        ''' empty) the name the copy is kept under, so one table can be cached twice.
        ''' </summary>
        Public Sub New(ByVal TableName_ As String, ByVal ConStr_ As String, ByVal SelectSql_ As String, ByVal Alias_ As String)
            TableName = TableName_
            ConStr = ConStr_
            SelectSql = SelectSql_
            CacheName = If(Alias_ Is Nothing OrElse Alias_.Trim.Length = 0, TableName_, Alias_)
        End Sub

        ''' <summary>The key the copy on disk was taken under ("" when there is none).</summary>
        Public Property KeyValue As String
            Get
                Return CacheFiles.ReadKey(CacheName)
            End Get
            Set(ByVal value As String)
                CacheFiles.WriteKey(CacheName, value, Nothing)
            End Set
        End Property

        ''' <summary>
        ''' The table: from disk while the server's key matches the copy's key and the select is the
        ''' same, else from the server (and the copy is renewed). ForceReload_ always goes to the
        ''' server. A server that can't be reached gives the copy on disk.
        ''' </summary>
        Public Function GetDataTable(ByVal ForceReload_ As Boolean) As DataTable
            Return CacheFiles.Load(CacheName, TableName, ConStr, SelectSql, EncryptionMethod <> EnumEncryptionMethod.None, ForceReload_)
        End Function

        ''' <summary>The copy on disk; a table named "error" when there is none or it can't be read.</summary>
        Public Function GetDataTableFromFile() As DataTable
            Return CacheFiles.ReadTable(CacheName, EncryptionMethod <> EnumEncryptionMethod.None)
        End Function

        ''' <summary>Removes the copy on disk and its key, so the next load goes to the server.</summary>
        Public Sub ClearCacheonDisk()
            CacheFiles.Clear(CacheName)
        End Sub

        ''' <summary>
        ''' Tells every cache of this table that its data changed: runs the table's parameterless
        ''' stored procedure UpdateKey_&lt;table&gt;, which gives the table a new key on the server.
        ''' </summary>
        Public Sub UpdateKeyWithParameterlessStoredProc()
            Using Cn As New SqlConnection(ConStr)
                Using Cmd As New SqlCommand("UpdateKey_" & TableName, Cn)
                    Cmd.CommandType = CommandType.StoredProcedure
                    Try
                        Cn.Open()
                        Cmd.ExecuteNonQuery()
                        Cn.Close()
                    Catch ex As Exception
                        LogError(ex.ToString & " :: @SoftexSyncClass.UpdateKeyWithParameterlessStoredProc(" & TableName & ")")
                    End Try
                End Using
            End Using
        End Sub

    End Class

    ''' <summary>The files behind the caches: the tables (.dat) and their keys (keysfile.xml).</summary>
    Friend Module CacheFiles

        Friend ReadOnly Property Folder As String
            Get
                Return Application.StartupPath
            End Get
        End Property

        Private ReadOnly Property KeysFile As String
            Get
                Return Path.Combine(Folder, "keysfile.xml")
            End Get
        End Property

        Private Function DataFile(ByVal CacheName As String) As String
            Return Path.Combine(Folder, CacheName & ".dat")
        End Function

#Region "Keys"
        Friend Function ReadKey(ByVal CacheName As String) As String
            Dim Keys As Dictionary(Of String, String) = xmlSettings.ReadXML(KeysFile)
            If Keys.ContainsKey(CacheName) Then Return Keys(CacheName)
            Return ""
        End Function

        Private Function ReadSelect(ByVal CacheName As String) As String
            Dim Keys As Dictionary(Of String, String) = xmlSettings.ReadXML(KeysFile)
            If Keys.ContainsKey(CacheName & ".select") Then Return Keys(CacheName & ".select")
            Return Nothing
        End Function

        ''' <summary>Keeps the copy's key (and, when given, the select it was taken with).</summary>
        Friend Sub WriteKey(ByVal CacheName As String, ByVal KeyValue As String, ByVal SelectSql As String)
            Dim Values As New Dictionary(Of String, String)
            Values(CacheName) = If(KeyValue, "")
            If SelectSql IsNot Nothing Then Values(CacheName & ".select") = SelectSql
            xmlSettings.WriteXML(KeysFile, Values)
        End Sub

        ''' <summary>The table's current key on the server ("" when it has none yet).</summary>
        Friend Function ReadServerKey(ByVal ConStr As String, ByVal TableName As String) As String
            Using Cn As New SqlConnection(ConStr)
                Using Cmd As New SqlCommand("select KeyValue from SyncKeys where TableName=@tablename", Cn)
                    Cmd.Parameters.AddWithValue("@tablename", TableName)
                    Cn.Open()
                    Dim K As Object = Cmd.ExecuteScalar
                    Cn.Close()
                    If K Is Nothing OrElse IsDBNull(K) Then Return ""
                    Return CStr(K)
                End Using
            End Using
        End Function
#End Region

#Region "Tables"
        ''' <summary>The cache's table: disk or server, as SoftexSyncClass.GetDataTable describes.</summary>
        Friend Function Load(ByVal CacheName As String, ByVal TableName As String, ByVal ConStr As String, ByVal SelectSql As String, ByVal Encrypt As Boolean, ByVal ForceReload As Boolean) As DataTable
            Dim ServerKey As String
            Try
                ServerKey = ReadServerKey(ConStr, TableName)
            Catch ex As Exception
                ' Offline: the copy on disk is all there is.
                LogError(ex.ToString & " :: @SoftexSyncClass.GetDataTable(" & CacheName & ")")
                Return ReadTable(CacheName, Encrypt)
            End Try
            ' A table the server keeps no key for can't tell when it changed, so it is always read.
            If Not ForceReload AndAlso ServerKey.Length > 0 AndAlso File.Exists(DataFile(CacheName)) AndAlso ReadKey(CacheName) = ServerKey AndAlso ReadSelect(CacheName) = SelectSql Then
                Dim Copy As DataTable = ReadTable(CacheName, Encrypt)
                If Copy.TableName <> "error" Then
                    WriteLog(CacheName & ": from disk")
                    Return Copy
                End If
            End If
            Try
                Dim Tbl As New DataTable(CacheName)
                Using Da As New SqlDataAdapter(SelectSql, ConStr)
                    Da.Fill(Tbl)
                End Using
                WriteTable(CacheName, Tbl, Encrypt)
                WriteKey(CacheName, ServerKey, SelectSql)
                WriteLog(CacheName & ": from the server (key " & ServerKey & ")")
                Return Tbl
            Catch ex As Exception
                LogError(ex.ToString & " :: @SoftexSyncClass.GetDataTable(" & CacheName & ")")
                Return ReadTable(CacheName, Encrypt)
            End Try
        End Function

        ''' <summary>The copy on disk; a table named "error" when there is none or it can't be read.</summary>
        Friend Function ReadTable(ByVal CacheName As String, ByVal Encrypt As Boolean) As DataTable
            Try
                Dim Bytes As Byte() = File.ReadAllBytes(DataFile(CacheName))
                If Encrypt Then Bytes = Crypt(CacheName, Bytes, False)
                Dim Tbl As New DataTable
                Using Ms As New MemoryStream(Bytes)
                    Tbl.ReadXml(Ms)
                End Using
                Return Tbl
            Catch ex As Exception
                Return New DataTable("error")
            End Try
        End Function

        Friend Sub WriteTable(ByVal CacheName As String, ByVal Tbl As DataTable, ByVal Encrypt As Boolean)
            If Tbl.TableName Is Nothing OrElse Tbl.TableName.Length = 0 Then Tbl.TableName = CacheName
            Dim Bytes As Byte()
            Using Ms As New MemoryStream
                Tbl.WriteXml(Ms, XmlWriteMode.WriteSchema)
                Bytes = Ms.ToArray
            End Using
            If Encrypt Then Bytes = Crypt(CacheName, Bytes, True)
            File.WriteAllBytes(DataFile(CacheName), Bytes)
        End Sub

        Friend Sub Clear(ByVal CacheName As String)
            If File.Exists(DataFile(CacheName)) Then File.Delete(DataFile(CacheName))
            WriteKey(CacheName, "", "")
        End Sub

        ''' <summary>AES over the file, keyed by this machine and the cache's name.</summary>
        Private Function Crypt(ByVal CacheName As String, ByVal Data As Byte(), ByVal Encrypt As Boolean) As Byte()
            Using Sha As SHA256 = SHA256.Create, A As Aes = Aes.Create
                A.Key = Sha.ComputeHash(Text.Encoding.UTF8.GetBytes(Environment.MachineName & "|" & CacheName))
                A.IV = New Byte(15) {}
                Array.Copy(Sha.ComputeHash(Text.Encoding.UTF8.GetBytes(CacheName)), A.IV, 16)
                Using T As ICryptoTransform = If(Encrypt, A.CreateEncryptor, A.CreateDecryptor)
                    Return T.TransformFinalBlock(Data, 0, Data.Length)
                End Using
            End Using
        End Function

        Private Sub WriteLog(ByVal Txt As String)
            If Not SoftexSyncClass.EnableLogging Then Exit Sub
            Try
                File.AppendAllText(Path.Combine(Folder, "SyncLog.txt"), Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & Txt & Environment.NewLine)
            Catch
            End Try
        End Sub
#End Region

    End Module

End Namespace
