' The tests run one at a time, so the test host starts one program process at a time.
<Assembly: Xunit.CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs RealandZD2F20's own start (through RealandZD2F20.TestDriver, in a process of its own under
''' this display) with an argument and a script of what a person does in the window, and gives
''' back what the driver printed. The program's folder (its StartupPath) is this test folder.
''' </summary>
Public Class ProgramRun
    Public Property Output As String
    Public Property ExitCode As Integer

    Public Shared ReadOnly Property Folder As String
        Get
            Return AppDomain.CurrentDomain.BaseDirectory.TrimEnd("/"c)
        End Get
    End Property

    ''' <summary>The script lines that type the stand-in's connection into the connection panel.</summary>
    Public Shared Function ConnectionLines() As String()
        Return {"set txtComputerName=" & AttendanceDb.Server, "set txtDBName=" & AttendanceDb.DatabaseName,
                "set ChckSQLAuthentication=True", "set txtLogin=" & AttendanceDb.Login, "set txtPassword=" & AttendanceDb.Password}
    End Function

    ''' <summary>Runs the program; Home is the user's home folder (where its user settings live).</summary>
    Public Shared Function Run(ByVal Argument As String, ByVal Home As String, ParamArray Script() As String) As ProgramRun
        ' Sessions that this process keeps open (RealandDatabaseUtilities' pooled connections) would
        ' keep the program from opening its own on the stand-in.
        Data.SqlClient.SqlConnection.ClearAllPools()
        Dim Info As New ProcessStartInfo("mono")
        Info.Arguments = """" & IO.Path.Combine(Folder, "RealandZD2F20.TestDriver.exe") & """" & If(Argument Is Nothing, "", " " & Argument)
        Info.WorkingDirectory = Folder
        Info.UseShellExecute = False
        Info.RedirectStandardOutput = True
        Info.RedirectStandardError = True
        Info.EnvironmentVariables("MONO_IOMAP") = "all"
        Info.EnvironmentVariables("HOME") = Home
        Info.EnvironmentVariables("XDG_DATA_HOME") = IO.Path.Combine(Home, ".local", "share")
        Info.EnvironmentVariables("XDG_CONFIG_HOME") = IO.Path.Combine(Home, ".config")
        Info.EnvironmentVariables("REALAND_DRIVER_SCRIPT") = String.Join(vbLf, Script)
        Using P As Process = Process.Start(Info)
            Dim ErrorText = P.StandardError.ReadToEndAsync()
            Dim OutText = P.StandardOutput.ReadToEndAsync()
            If Not P.WaitForExit(120000) Then
                P.Kill()
                Throw New TimeoutException("The program did not end: " & OutText.Result)
            End If
            Return New ProgramRun With {.Output = OutText.Result, .ExitCode = P.ExitCode}
        End Using
    End Function

    ''' <summary>A new empty home folder.</summary>
    Public Shared Function NewHome() As String
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "realand-home-" & Guid.NewGuid().ToString("N"))
        IO.Directory.CreateDirectory(Path)
        Return Path
    End Function

    ''' <summary>The lines the driver printed.</summary>
    Public Function Lines() As List(Of String)
        Return Output.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(L) L.TrimEnd(ChrW(13))).ToList()
    End Function

    ''' <summary>The value the driver printed for "show Name".</summary>
    Public Function Shown(ByVal Name As String) As String
        Dim Line As String = Lines().LastOrDefault(Function(L) L.StartsWith(Name & "="))
        If Line Is Nothing Then Throw New Xunit.Sdk.XunitException("No value for " & Name & " in:" & vbLf & Output)
        Return Line.Substring(Name.Length + 1)
    End Function

    ''' <summary>Every value the driver printed for "show Name", in order.</summary>
    Public Function ShownAll(ByVal Name As String) As List(Of String)
        Return Lines().Where(Function(L) L.StartsWith(Name & "=")).Select(Function(L) L.Substring(Name.Length + 1)).ToList()
    End Function

    ''' <summary>The "ROW" lines of a grid the driver printed (the Index-th, 0 first; the last by default).</summary>
    Public Function GridRows(Optional ByVal Index As Integer = -1) As List(Of String)
        Dim All As List(Of String) = Lines()
        Dim Starts As List(Of Integer) = Enumerable.Range(0, All.Count).Where(Function(i) All(i).StartsWith("ROWS ")).ToList()
        If Starts.Count = 0 Then Throw New Xunit.Sdk.XunitException("No grid in:" & vbLf & Output)
        Dim Start As Integer = If(Index < 0, Starts.Last, Starts(Index))
        Return All.Skip(Start + 1).TakeWhile(Function(L) L.StartsWith("ROW ")).Select(Function(L) L.Substring(4)).ToList()
    End Function

    ''' <summary>The message boxes the program showed, as "caption: text".</summary>
    Public Function Messages() As List(Of String)
        Return Lines().Where(Function(L) L.StartsWith("MSG ")).Select(Function(L) L.Substring(4)).ToList()
    End Function
End Class
