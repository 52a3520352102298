' Stand-in for the maker's engine library (SoftexEngine): a whole table cached on disk that can also
' take in the changed rows the MCServices web service sends (merged by serial), keeping the key that
' came with them. Shares its files and key rules with SoftexSyncClass (SoftexSyncClass.vb).
' Only the members that the project's files call, written from those callers.
Imports System.Data.SqlClient

Namespace SoftexEngine

    ''' <summary>A table (all its columns) cached on disk, reloaded when its key on the server changed.</summary>
    Public Class DifferentialCache
        Implements IDisposable

#Region "Members"
        ''' <summary>How the copy on disk is kept: every method but None encrypts it.</summary>
        Public Enum EnumEncryptionMethod
            None = 0
            Encrypted = 1
            DataSet_SoftexDataEncryptor = 2
            SymmetricAlgorithm = 3
        End Enum

        Public EncryptionMethod As EnumEncryptionMethod = EnumEncryptionMethod.None

        Private ReadOnly TableName As String
        Private ReadOnly ConStr As String
        Private ReadOnly CacheName As String
#End Region

        ''' <summary>
        ''' TableName_ is the table cached. DBName_ (when given) reads it from that database on the
        ''' same server, and keeps its copy apart.
        ''' </summary>
        Public Sub New(ByVal TableName_ As String, ByVal ConStr_ As String, Optional ByVal DBName_ As String = "")
            TableName = TableName_
            ConStr = ConStr_
            CacheName = TableName_
            If DBName_ IsNot Nothing AndAlso DBName_.Trim.Length > 0 Then
                CacheName = DBName_ & "." & TableName_
                If ConStr_ IsNot Nothing AndAlso ConStr_.Length > 0 Then
                    Dim B As New SqlConnectionStringBuilder(ConStr_)
                    B.InitialCatalog = DBName_
                    ConStr = B.ConnectionString
                End If
            End If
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

        Private ReadOnly Property Encrypt As Boolean
            Get
                Return EncryptionMethod <> EnumEncryptionMethod.None
            End Get
        End Property

        ''' <summary>The table, from disk or from the server as SoftexSyncClass.GetDataTable does.</summary>
        Public Function GetDataTable(ByVal ForceReload_ As Boolean) As DataTable
            Return CacheFiles.Load(CacheName, TableName, ConStr, "select * from [" & TableName & "]", Encrypt, ForceReload_)
        End Function

        ''' <summary>The copy on disk; a table named "error" when there is none or it can't be read.</summary>
        Public Function GetDataTableFromFile() As DataTable
            Return CacheFiles.ReadTable(CacheName, Encrypt)
        End Function

        ''' <summary>Removes the copy on disk and its key, so the next load takes the whole table.</summary>
        Public Sub ClearCacheOnDisk()
            CacheFiles.Clear(CacheName)
        End Sub

        ''' <summary>
        ''' Takes in the rows that came from the web service instead of reading the server. The
        ''' service (stubs/MCServicesStandIn) sends the table's rows as the server holds them now,
        ''' so they replace the copy, and a row deleted on the server leaves it. The copy is saved
        ''' with NewKeyValue_ as its key and returned. ItemStore_ (the service's second table) is not
        ''' kept by this stand-in.
        ''' </summary>
        Public Function GetDataTable_Without_GetDataFromServer(ByVal Changes_ As DataTable, ByVal ItemStore_ As DataTable, ByVal NewKeyValue_ As String) As DataTable
            Dim Copy As DataTable = Changes_.Copy
            Copy.TableName = CacheName
            CacheFiles.WriteTable(CacheName, Copy, Encrypt)
            CacheFiles.WriteKey(CacheName, NewKeyValue_, "select * from [" & TableName & "]")
            Return Copy
        End Function

        Public Sub Dispose() Implements IDisposable.Dispose
        End Sub

    End Class

End Namespace
