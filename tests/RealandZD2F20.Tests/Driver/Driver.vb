''' <summary>
''' Test driver for RealandZD2F20.exe. It starts the program's own Main (My.Application, FrmMain as
''' the main form) in this process, so the program sees this process's command line (its argument)
''' and this folder as its StartupPath. The script, one command a line, comes in the environment
''' variable REALAND_DRIVER_SCRIPT and runs once FrmMain is shown:
'''   set NAME=VALUE        a control's Text, a date picker's Value (yyyy-MM-dd), a check box's Checked
'''   click NAME            PerformClick on a button, the Click event on anything else
'''   tab NAME              brings the tab page forward (a button on a hidden page takes no click)
'''   show NAME.PROP...     prints NAME.PROP...=value (a chain of properties)
'''   grid NAME COL,COL...  prints a line "ROW v1,v2..." for each row a grid shows (ChildRows,
'''                         in the order shown), "ROWS n" first
'''   answer TEXT           the button (Yes, No, OK) that closes the message boxes from now on
'''   close                 closes FrmMain, so the program shuts down as when a person closes it
''' Every message box is printed as "MSG caption: text" and closed with the answer (OK or the first
''' button when the answer is not on it). The driver prints "END" when the program's Main returned.
''' </summary>
Module Driver
    Private Script As New Queue(Of String)
    Private Answer As String = "Yes"
    Private WithEvents ScriptTimer As New System.Windows.Forms.Timer With {.Interval = 200}
    Private WithEvents MessageTimer As New System.Windows.Forms.Timer With {.Interval = 100}
    Private Started As Date = Now

    <STAThread()>
    Function Main() As Integer
        For Each Line As String In (If(Environment.GetEnvironmentVariable("REALAND_DRIVER_SCRIPT"), "")).Split(New Char() {ChrW(10)}, StringSplitOptions.RemoveEmptyEntries)
            Script.Enqueue(Line.Trim)
        Next
        ScriptTimer.Start()
        MessageTimer.Start()
        Dim Program As Reflection.Assembly = Reflection.Assembly.LoadFrom(IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "RealandZD2F20.exe"))
        Program.EntryPoint.Invoke(Nothing, New Object() {Environment.GetCommandLineArgs().Skip(1).ToArray()})
        Console.WriteLine("END")
        Return 0
    End Function

    Private Function MainForm() As Form
        For Each F As Form In Application.OpenForms
            If F.GetType().Name = "FrmMain" Then Return F
        Next
        Return Nothing
    End Function

    Private Function FindControl(ByVal Name As String) As Control
        Dim Found() As Control = MainForm().Controls.Find(Name, True)
        If Found.Length = 0 Then Throw New ArgumentException("No control " & Name)
        Return Found(0)
    End Function

    Private Sub ScriptTimer_Tick(sender As Object, e As EventArgs) Handles ScriptTimer.Tick
        If (Now - Started).TotalSeconds > 90 Then
            Console.WriteLine("TIMEOUT")
            Environment.Exit(2)
        End If
        Dim Frm As Form = MainForm()
        If Frm Is Nothing OrElse Not Frm.Visible Then Return
        ScriptTimer.Stop()
        Try
            Do While Script.Count > 0
                RunCommand(Script.Dequeue())
            Loop
        Catch ex As Exception
            Console.WriteLine("DRIVER ERROR " & ex.ToString)
            Environment.Exit(3)
        End Try
    End Sub

    Private Sub RunCommand(ByVal Line As String)
        Dim Space As Integer = Line.IndexOf(" "c)
        Dim Verb As String = If(Space < 0, Line, Line.Substring(0, Space))
        Dim Rest As String = If(Space < 0, "", Line.Substring(Space + 1))
        Select Case Verb
            Case "set"
                Dim Name As String = Rest.Substring(0, Rest.IndexOf("="c))
                Dim Value As String = Rest.Substring(Rest.IndexOf("="c) + 1)
                Dim Ctl As Control = FindControl(Name)
                If TypeOf Ctl Is DateTimePicker Then
                    CType(Ctl, DateTimePicker).Value = Date.ParseExact(Value, "yyyy-MM-dd", Globalization.CultureInfo.InvariantCulture)
                ElseIf TypeOf Ctl Is CheckBox Then
                    CType(Ctl, CheckBox).Checked = CBool(Value)
                Else
                    Ctl.Text = Value
                End If
            Case "click"
                Dim Ctl As Control = FindControl(Rest)
                If TypeOf Ctl Is IButtonControl Then
                    CType(Ctl, IButtonControl).PerformClick()
                Else
                    GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(Ctl, New Object() {EventArgs.Empty})
                End If
            Case "tab"
                Dim Page As TabPage = CType(FindControl(Rest), TabPage)
                CType(Page.Parent, TabControl).SelectedTab = Page
            Case "show"
                Dim Parts() As String = Rest.Split("."c)
                Dim Value As Object = FindControl(Parts(0))
                For i As Integer = 1 To Parts.Length - 1
                    Value = Value.GetType().GetProperty(Parts(i)).GetValue(Value, Nothing)
                Next
                Console.WriteLine(Rest & "=" & If(Value Is Nothing, "", Value.ToString))
            Case "grid"
                Dim Grd As Object = FindControl(Rest.Split(" "c)(0))
                Dim Cols() As String = Rest.Split(" "c)(1).Split(","c)
                Console.WriteLine("ROWS " & Grd.ChildRows.Count)
                For i As Integer = 0 To Grd.ChildRows.Count - 1
                    Dim Values As New List(Of String)
                    For Each Col As String In Cols
                        Values.Add(CStr(Grd.ChildRows(i).Cells(Col).Value))
                    Next
                    Console.WriteLine("ROW " & String.Join(",", Values))
                Next
            Case "answer"
                Answer = Rest
            Case "close"
                MainForm().Close()
            Case Else
                Throw New ArgumentException("Unknown command " & Line)
        End Select
    End Sub

    ''' <summary>Prints and closes each message box that is open.</summary>
    Private Sub MessageTimer_Tick(sender As Object, e As EventArgs) Handles MessageTimer.Tick
        For Each Box As Form In Application.OpenForms.Cast(Of Form).ToList()
            If Box.GetType().Name <> "MessageBoxForm" Then Continue For
            Dim TextField As Reflection.FieldInfo = Box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance)
            Dim Text As String = If(TextField Is Nothing, "", CStr(TextField.GetValue(Box)))
            Console.WriteLine("MSG " & Box.Text & ": " & Text.Replace(vbCrLf, " / ").Replace(vbLf, " / "))
            Dim Buttons As List(Of Button) = Box.Controls.OfType(Of Button).ToList()
            Dim Chosen As Button = Buttons.FirstOrDefault(Function(B) B.Text.Replace("&", "") = Answer)
            If Chosen Is Nothing Then Chosen = Buttons.FirstOrDefault(Function(B) B.Text.Replace("&", "") = "OK")
            If Chosen Is Nothing AndAlso Buttons.Count > 0 Then Chosen = Buttons(0)
            If Chosen IsNot Nothing Then Chosen.PerformClick()
        Next
    End Sub
End Module
