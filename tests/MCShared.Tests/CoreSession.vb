Imports System.Configuration
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports MC_Shared
Imports SoftexEngine

''' <summary>
''' What the core tests do in the host program's place: the session (the MC database on the SQL
''' Server stand-in from App.config, the user, the language, the granted permissions), the setup
''' keys loaded, and quick reads and writes of the tables behind what the library does.
''' </summary>
Friend Module CoreSession

    ''' <summary>Sets the session as a host does after its sign-in, and loads the setup keys.</summary>
    Friend Sub StartSession(Optional ByVal UserCode As Integer = 1, Optional ByVal Branch As Integer = 0)
        Dim S As Func(Of String, String) = AddressOf Setting
        Softex_Library_Variables_and_Routines.Lang = Languages.English
        StartupRoutines.DB = New SoftexSQLDB() With {.ServerName = S("SqlServer"), .DatabaseName = S("Database"), .Login = S("Login"), .Password = S("Password")}
        StartupRoutines.Scode = UserCode
        StartupRoutines.UserName = "Tester" & UserCode
        StartupRoutines.UserBranchCode = Branch
        StartupRoutines.ServerIP = S("SqlServer")
        GrantedPermissions.Clear()
        WebAccess.Working_Under_WebEnvironment = False
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
    End Sub

    ''' <summary>A test setting, from this assembly's own config file (App.config).</summary>
    Private Function Setting(ByVal Key As String) As String
        Return ConfigurationManager.OpenExeConfiguration(GetType(CoreSession).Assembly.Location).AppSettings.Settings(Key).Value
    End Function

    Friend Function CoreConStr() As String
        Return StartupRoutines.DB.ExposeDbCnString(1234)
    End Function

    Private ReadOnly Rnd As New Random()

    ''' <summary>A number of its own for each test (names, codes, keys), so tests never meet.</summary>
    Friend Function CoreKey() As Integer
        SyncLock Rnd
            Return Rnd.Next(1000000, 2000000000)
        End SyncLock
    End Function

    ''' <summary>Runs a SQL text on the stand-in; gives back its first value.</summary>
    Friend Function CoreSql(ByVal Text As String, ByVal ParamArray NamesAndValues() As Object) As Object
        Using Cn As New SqlConnection(CoreConStr())
            Using Cmd As New SqlCommand(Text, Cn)
                For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
                    Cmd.Parameters.AddWithValue(CStr(NamesAndValues(i)), NamesAndValues(i + 1))
                Next
                Cn.Open()
                Return Cmd.ExecuteScalar()
            End Using
        End Using
    End Function

    ''' <summary>A setup key written straight into softexsetup (then the keys are reloaded).</summary>
    Friend Sub SetSetupKey(ByVal Name As String, ByVal Value As String)
        CoreSql("delete from softexsetup where keyname=@k; insert into softexsetup (keyname, keyvalue) values (@k, @v)", "@k", Name, "@v", Value)
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
    End Sub

    Friend Sub DropSetupKey(ByVal Name As String)
        CoreSql("delete from softexsetup where keyname=@k", "@k", Name)
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
    End Sub

    Private Refuser As Net.Sockets.TcpListener

    ''' <summary>
    ''' A database on this machine whose server hangs up at once (a listener that closes every
    ''' connection it takes), as a server that can't be reached, without waiting out a connect timeout.
    ''' </summary>
    Friend Function UnreachableDB() As SoftexSQLDB
        If Refuser Is Nothing Then
            Refuser = New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
            Refuser.Start()
            Dim T As New Threading.Thread(Sub()
                                              Do
                                                  Refuser.AcceptTcpClient().Close()
                                              Loop
                                          End Sub) With {.IsBackground = True}
            T.Start()
        End If
        Dim Port As Integer = CType(Refuser.LocalEndpoint, Net.IPEndPoint).Port
        Return New SoftexSQLDB() With {.ServerName = "127.0.0.1," & Port, .DatabaseName = "MC", .Login = "sa", .Password = "x"}
    End Function

    ''' <summary>Today's day number on the server, as dbo.gdatex gives it.</summary>
    Friend Function ServerDay() As Integer
        Return CInt(CoreSql("select dbo.gdatex(getdate())"))
    End Function

End Module

''' <summary>
''' Answers the message and input boxes a test's action opens, as a user would: records their texts
''' and presses the button Answer names ("Yes", "No", "OK"), from a timer on the test's thread while
''' the modal box runs its message loop.
''' </summary>
Friend Class CoreDialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public Answer As String = "OK"
    Private WithEvents Tick As New Timer With {.Interval = 100}

    Public Sub New(Optional ByVal Answer_ As String = "OK")
        Answer = Answer_
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            If F.GetType.FullName.Contains("MessageBoxForm") Then
                Messages.Add(MessageText(F))
                Dim B As Button = AllControls(F).OfType(Of Button).FirstOrDefault(Function(x) x.Text.Replace("&", "") = Answer)
                If B IsNot Nothing Then B.PerformClick() Else F.Close()
            End If
        Next
    End Sub

    Private Shared Function AllControls(ByVal Parent As Control) As IEnumerable(Of Control)
        Return Parent.Controls.Cast(Of Control).SelectMany(Function(c) {c}.Concat(AllControls(c)))
    End Function

    ''' <summary>The text a message box shows (Mono keeps it in a private field of its form).</summary>
    Private Shared Function MessageText(ByVal F As Form) As String
        For Each Fld As Reflection.FieldInfo In F.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If Fld.FieldType Is GetType(String) Then
                Dim V As String = CStr(Fld.GetValue(F))
                If V IsNot Nothing AndAlso V <> F.Text Then Return V
            End If
        Next
        Return F.Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub

End Class
