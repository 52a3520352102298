Imports System.IO
Imports MC_Shared
Imports Xunit

''' <summary>
''' Starts the MCServices stand-in (stubs/MCServicesStandIn) at the address MC_Shared's setting names,
''' in a folder of its own (its outbox is there), and stops it after the tests.
''' </summary>
Public Class CoreServiceFixture
    Implements IDisposable

    ''' <summary>
    ''' A new folder per run, named by a GUID, keeps the outboxes of different runs apart.
    ''' </summary>
    Public ReadOnly Folder As String = Path.Combine(Path.GetTempPath(), "mcservices-" & Guid.NewGuid.ToString("N"))
    Private ReadOnly Proc As Process

    Public Sub New()
        Dim Root As String = AppDomain.CurrentDomain.BaseDirectory
        ' Walks up from the test binaries until it reaches the folder that holds the solution
        ' file.
        Do Until File.Exists(Path.Combine(Root, "Enterprise.sln"))
            Root = Path.GetDirectoryName(Root.TrimEnd(Path.DirectorySeparatorChar))
        Loop
        ' Takes the newest built copy of the service found anywhere under bin, judged by last
        ' write time.
        Dim Exe As String = Directory.GetFiles(Path.Combine(Root, "stubs", "MCServicesStandIn", "bin"), "MCServicesStandIn.exe", SearchOption.AllDirectories).OrderByDescending(Function(f) File.GetLastWriteTime(f)).First
        Directory.CreateDirectory(Folder)
        ' Runs the service under mono with its listen prefix and outbox path. Standard output is
        ' redirected so the next line can wait on it.
        Proc = Process.Start(New ProcessStartInfo("mono", """" & Exe & """ http://127.0.0.1:14390/ """ & Outbox & """") With {.WorkingDirectory = Folder, .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Blocks until the service writes its first line, so no test calls the service before it
        ' is listening.
        Proc.StandardOutput.ReadLine() ' "listening on ..."
    End Sub

    Public ReadOnly Property Outbox As String
        Get
            Return Path.Combine(Folder, "outbox")
        End Get
    End Property

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Kills the process only if it is still running. If the folder can't be deleted
        ' afterwards, it is left in place instead of failing the run.
        If Not Proc.HasExited Then Proc.Kill()
        Proc.Dispose()
        Try
            Directory.Delete(Folder, True)
        Catch ex As IOException
        End Try
    End Sub
End Class

''' <summary>The MCServices client's two called operations, against the stand-in service.</summary>
<Collection("Lang")>
Public Class CoreServiceTests
    Implements IClassFixture(Of CoreServiceFixture)

    ''' <summary>
    ''' The class fixture gives one service process shared by all tests of this class.
    ''' </summary>
    Private ReadOnly Service As CoreServiceFixture

    Public Sub New(ByVal Fixture As CoreServiceFixture)
        Service = Fixture
    End Sub

    <Fact>
    Public Sub SendInstantEmail_PutsTheMessageInTheOutbox()
        StartSession()
        Dim Subject As String = "Statement " & CoreKey()
        ' The subject carries a key of the test's own, so only this test's message in the outbox
        ' can match.
        Assert.True(SharedFunctions.SendInstantEmail("client@example.com", Subject, "<b>Balance: 120</b>", "Client"))
        Assert.Contains(Directory.GetFiles(Service.Outbox, "*.eml"), Function(F) File.ReadAllText(F).Contains("Subject: " & Subject))
    End Sub

    <Fact>
    Public Sub OnlineCaches_TakeTheChangedRowsFromTheService()
        StartSession()
        ' The key is set in the local cache only, which sends the caches through the online
        ' service. The Finally reloads the keys from the table, which removes it.
        SoftexSetupCode.UpdateSoftexSetupKeyinLocalCache("mconline", "1")
        Try
            Dim First As String = "Client " & CoreKey(), Second As String = "Client " & CoreKey()
            CoreSql("insert into clients (name, status, branch) values (@n, 1, -1)", "@n", First)
            ' Moves the clients key so that the next read asks the service for the changed rows.
            OfflineStorageModule.UpdateKey("clients")
            Assert.Contains(First, Names(OfflineStorageModule.GetClientsTbl()))
            ' The key did not move, so the service sends nothing and the copy on disk answers.
            CoreSql("insert into clients (name, status, branch) values (@n, 1, -1)", "@n", Second)
            Assert.DoesNotContain(Second, Names(OfflineStorageModule.GetClientsTbl()))
            OfflineStorageModule.UpdateKey("clients")
            Dim Now_ As List(Of String) = Names(OfflineStorageModule.GetClientsTbl())
            Assert.Contains(First, Now_)
            Assert.Contains(Second, Now_)
            ' A client deleted on the server leaves the cache with the next refresh.
            CoreSql("delete from clients where name=@n", "@n", First)
            ' The refresh after the server-side delete removes the row from the cached copy as
            ' well.
            OfflineStorageModule.UpdateKey("clients")
            Assert.DoesNotContain(First, Names(OfflineStorageModule.GetClientsTbl()))
        Finally
            OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
        End Try
    End Sub

    Private Shared Function Names(ByVal Tbl As DataTable) As List(Of String)
        Return Tbl.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("name"))).ToList
    End Function

End Class
