' Stand-in for SQL Server (which can't be had): the program. It listens on 127.0.0.1 at the port of its
' setting (App.config "Port", or the first argument), takes the logins of its settings, keeps one SQLite
' file per database in the data folder (the "DataFolder" setting, or the second argument), and first
' loads the T-SQL scripts named after them (each file's name before its first dot is the database;
' batches are split on GO lines). Only those databases are opened.
Imports System.Configuration
Imports System.IO
Imports System.Net
Imports System.Net.Sockets
Imports System.Text.RegularExpressions
Imports System.Threading
Imports Mono.Data.Sqlite

Public Module Program
    ''' <summary>The logins it takes ("Logins" setting, SQL Server authentication) and their password ("Password").</summary>
    Public Logins As String()
    Public Password As String

    Public Sub Main(args As String())
        Logins = If(ConfigurationManager.AppSettings("Logins"), "").Split(","c)
        Password = ConfigurationManager.AppSettings("Password")
        Dim port = CInt(If(ConfigurationManager.AppSettings("Port"), "14330"))
        Dim dataDir = If(ConfigurationManager.AppSettings("DataFolder"), "data")
        If args.Length > 0 Then port = CInt(args(0))
        If args.Length > 1 Then dataDir = args(1)
        Session.DataDir = Path.GetFullPath(dataDir)
        Directory.CreateDirectory(Session.DataDir)
        SqliteFunction.RegisterFunction(GetType(SsFunction))
        For Each script In args.Skip(2)
            LoadScript(script)
        Next
        Dim listener As New TcpListener(IPAddress.Loopback, port)
        Try
            listener.Start()
        Catch ex As SocketException
            Console.Error.WriteLine("cannot listen on 127.0.0.1," & port & ": " & ex.Message)
            Environment.Exit(1)
        End Try
        Console.WriteLine("listening on 127.0.0.1," & port)
        Do
            Dim client = listener.AcceptTcpClient
            Dim conn As New TdsConnection(client)
            Dim t As New Thread(AddressOf conn.Run) With {.IsBackground = True}
            t.Start()
        Loop
    End Sub

    ''' <summary>Runs a schema script into the database its file name gives, batch by batch; errors are reported and skipped.</summary>
    Private Sub LoadScript(file As String)
        Dim database = Path.GetFileName(file).Split("."c)(0)
        Dim s As New Session(database, True)
        Dim w As New TdsWriter(Stream.Null)
        Dim lines = IO.File.ReadAllLines(file)
        Dim batch As New List(Of String)
        Dim startLine = 1, errors = 0, batches = 0
        For k = 0 To lines.Length
            If k = lines.Length OrElse Regex.IsMatch(lines(k), "^\s*GO\s*(--.*)?$", RegexOptions.IgnoreCase) Then
                Dim text = String.Join(vbLf, batch)
                If text.Trim <> "" Then
                    batches += 1
                    Dim e = s.RunBatch(text, w)
                    w.FinishBatch()
                    If e IsNot Nothing Then
                        errors += 1
                        Console.Error.WriteLine(file & "(" & (startLine + e.LineNumber - 1) & "): error " & e.Number & ": " & e.Message)
                    End If
                End If
                batch.Clear()
                startLine = k + 2
            Else
                batch.Add(lines(k))
            End If
        Next
        s.Close()
        Console.WriteLine("loaded " & file & " into " & database & " (" & batches & " batches, " & errors & " errors)")
    End Sub
End Module
