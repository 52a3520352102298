Imports System.Configuration
Imports System.Reflection
Imports MC_Shared
Imports SoftexEngine

''' <summary>
''' Does the host program's part for MC_Shared: sets the session from the settings (database, user,
''' language, branch, permissions), registers with ActionsLog, loads the setup keys, and then opens
''' the screen or calls the member named on the command line:
'''   MCSharedExample [--data file.sql] Screen [args]       opens MC_Shared's form or report Screen
'''   MCSharedExample [--data file.sql] Class.Member [args] calls a shared member and prints the result
''' A form or report is made by its constructor that takes the args; a table arg is the select that reads it.
''' --data first runs a T-SQL file (batches split by GO) on the database: the data to work on.
''' </summary>
Module Program

    <STAThread()>
    Function Main(ByVal Args() As String) As Integer
        Application.EnableVisualStyles()
        Dim A As New List(Of String)(Args)
        Dim S As Specialized.NameValueCollection = ConfigurationManager.AppSettings

        ' The session, as the host program sets it after its sign-in.
        Lang = CType([Enum].Parse(GetType(Languages), S("Language")), Languages)
        StartupRoutines.DB = New SoftexSQLDB() With {.ServerName = S("SqlServer"), .DatabaseName = S("Database"), .Login = S("Login"), .Password = S("Password")}
        StartupRoutines.Scode = CInt(S("UserCode"))
        StartupRoutines.UserName = S("UserName")
        StartupRoutines.UserBranchCode = CInt(S("UserBranch"))
        For Each N As String In S("Permissions").Split({","c}, StringSplitOptions.RemoveEmptyEntries)
            GrantedPermissions.Add(CInt(N))
        Next
        StartupRoutines.InitializeActionsLogDLL()

        If A.Count >= 2 AndAlso A(0) = "--data" Then
            RunSqlFile(A(1))
            A.RemoveRange(0, 2)
        End If
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
        If A.Count = 0 Then
            Console.WriteLine("usage: MCSharedExample [--data file.sql] Screen | Class.Member [args]")
            Return 1
        End If

        Dim Lib_ As Assembly = GetType(StartupRoutines).Assembly
        Dim Name As String = A(0)
        Dim FormType As Type = Lib_.GetType("MC_Shared." & Name)
        If FormType IsNot Nothing AndAlso (GetType(Form).IsAssignableFrom(FormType) OrElse GetType(Telerik.Reporting.Report).IsAssignableFrom(FormType)) Then
            ' The constructor that takes the arguments given after the name.
            Dim Ctor As ConstructorInfo = FormType.GetConstructors().First(Function(C) C.GetParameters.Length = A.Count - 1)
            Dim Made As Object = Ctor.Invoke(Ctor.GetParameters.Select(Function(P, I) ToValue(A(I + 1), P.ParameterType)).ToArray)
            If TypeOf Made Is Form Then
                Application.Run(CType(Made, Form))
            Else
                ShowTelerikReport(CType(Made, Telerik.Reporting.Report), Name)
                Application.Run(Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Single)
            End If
            Return 0
        End If

        ' Class.Member: a shared method or property of one of MC_Shared's classes or modules.
        Dim Dot As Integer = Name.LastIndexOf("."c)
        Dim Owner As Type = Lib_.GetType("MC_Shared." & Name.Substring(0, Dot))
        Dim Values As List(Of String) = A.Skip(1).ToList
        Dim Found As MethodInfo = Owner.GetMethods(BindingFlags.Public Or BindingFlags.Static).FirstOrDefault(
            Function(M) (M.Name = Name.Substring(Dot + 1) OrElse M.Name = "get_" & Name.Substring(Dot + 1)) AndAlso M.GetParameters.Length >= Values.Count AndAlso
                        M.GetParameters.Skip(Values.Count).All(Function(P) P.IsOptional))
        Dim CallArgs As Object() = Found.GetParameters.Select(Function(P, I) If(I < Values.Count, ToValue(Values(I), P.ParameterType), P.DefaultValue)).ToArray
        Print(Found.Invoke(Nothing, CallArgs))
        Return 0
    End Function

    ''' <summary>A command-line text as a parameter's type (numbers, True/False, enum names, text).</summary>
    Private Function ToValue(ByVal Text As String, ByVal T As Type) As Object
        ' A ByRef parameter's type is DataTable&, Integer& ...: the value is of its element type.
        If T.IsByRef Then T = T.GetElementType
        If T.IsEnum Then Return [Enum].Parse(T, Text)
        If T Is GetType(DataTable) OrElse T Is GetType(StandAloneGridFormOptions) OrElse T Is GetType(SoftexCTLS2.ComboX2) Then
            ' A table argument is given as the select that reads it; so are a grid screen's options
            ' (the table it shows, with its search, Excel and report tools) and a combo (the rows it
            ' lists: serial, name).
            Dim Tbl As New DataTable
            Using Da As New SqlClient.SqlDataAdapter(Text, StartupRoutines.DB.ExposeDbCnString(1234))
                Da.Fill(Tbl)
            End Using
            If T Is GetType(StandAloneGridFormOptions) Then Return New StandAloneGridFormOptions("", Tbl, ShowAdvancedSearch_:=True, ExportToExcelFile_:=True, PrintToTelerikReport_:=True)
            If T Is GetType(DataTable) Then Return Tbl
            Dim Combo As New SoftexCTLS2.ComboX2
            Combo.LoadData(Tbl.DefaultView)
            Return Combo
        End If
        Return Convert.ChangeType(Text, T, Globalization.CultureInfo.InvariantCulture)
    End Function

    ''' <summary>Prints a result: a table's rows, a list's items, or the value.</summary>
    Private Sub Print(ByVal Result As Object)
        If TypeOf Result Is DataTable Then
            Dim Tbl As DataTable = CType(Result, DataTable)
            Console.WriteLine(String.Join(vbTab, Tbl.Columns.Cast(Of DataColumn).Select(Function(C) C.ColumnName)))
            For Each R As DataRow In Tbl.Rows
                Console.WriteLine(String.Join(vbTab, R.ItemArray.Select(Function(V) Convert.ToString(V))))
            Next
            Console.WriteLine(Tbl.Rows.Count & " rows")
        ElseIf TypeOf Result Is IEnumerable AndAlso Not TypeOf Result Is String Then
            For Each Item As Object In CType(Result, IEnumerable)
                Console.WriteLine(Item)
            Next
        Else
            Console.WriteLine(If(Result, "(nothing)"))
        End If
    End Sub

    ''' <summary>Runs a T-SQL file on the session's database, batch by batch (lines holding only GO).</summary>
    Private Sub RunSqlFile(ByVal FileName As String)
        Dim Batches As String() = Text.RegularExpressions.Regex.Split(IO.File.ReadAllText(FileName), "^\s*GO\s*$", Text.RegularExpressions.RegexOptions.Multiline Or Text.RegularExpressions.RegexOptions.IgnoreCase)
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Cn.Open()
            For Each Batch As String In Batches
                If Batch.Trim.Length = 0 Then Continue For
                Using Cmd As New SqlClient.SqlCommand(Batch, Cn)
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

End Module
