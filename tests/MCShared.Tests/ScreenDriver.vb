Imports System.Windows.Forms
Imports Xunit

''' <summary>
''' What the screen tests do in the user's place: find a screen's controls by name as they stand on
''' it, press its buttons and keys, let its events run, and read what it shows. A copy of the screen
''' is saved as PNG (SCREEN_SHOTS names the folder) when a test asks, to look at it once.
''' </summary>
Friend Module ScreenDriver

    ''' <summary>The control named Name on the form (searched through every container).</summary>
    Friend Function Ctl(Of T As Control)(ByVal Frm As Control, ByVal Name As String) As T
        Dim Found() As Control = Frm.Controls.Find(Name, True)
        Assert.True(Found.Length > 0, "no control " & Name & " on " & Frm.Name)
        Return CType(Found(0), T)
    End Function

    ''' <summary>Presses the button named Name (a Button or a RadButton), then lets the screen work.</summary>
    Friend Sub Press(ByVal Frm As Control, ByVal Name As String)
        Dim B As Control = Ctl(Of Control)(Frm, Name)
        If TypeOf B Is IButtonControl Then CType(B, IButtonControl).PerformClick() Else B.GetType.GetMethod("PerformClick").Invoke(B, Nothing)
        Idle()
    End Sub

    ''' <summary>Gives the screen's events and timers their turn.</summary>
    Friend Sub Idle()
        For i As Integer = 1 To 5
            Application.DoEvents()
        Next
    End Sub

    ''' <summary>Shows the form (not modal), lets it load and paint.</summary>
    Friend Sub Open(ByVal Frm As Form)
        Frm.Show()
        Idle()
    End Sub

    ''' <summary>Enters a control as the user does (its Enter event loads its list).</summary>
    Friend Sub Enter(ByVal Frm As Form, ByVal Name As String)
        Dim C As Control = Ctl(Of Control)(Frm, Name)
        C.Focus()
        C.GetType.GetMethod("OnEnter", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(C, {EventArgs.Empty})
        Idle()
    End Sub

    ''' <summary>Clicks a cell of a grid as the user does (CellClick, then CellContentClick).</summary>
    Friend Sub ClickCell(ByVal Grid As DataGridView, ByVal Column As String, ByVal Row As Integer)
        Dim E As New DataGridViewCellEventArgs(Grid.Columns(Column).Index, Row)
        Grid.CurrentCell = Grid.Rows(Row).Cells(Column)
        Raise(Grid, "OnCellClick", E)
        Raise(Grid, "OnCellContentClick", E)
        Idle()
    End Sub

    ''' <summary>The menu item named Name on a tool strip of the form (searched through its drop-downs).</summary>
    Friend Function MenuItem(ByVal Frm As Control, ByVal Strip As String, ByVal Name As String) As ToolStripItem
        Dim Found As ToolStripItem = FindItem(Ctl(Of ToolStrip)(Frm, Strip).Items, Name)
        Assert.True(Found IsNot Nothing, "no menu item " & Name)
        Return Found
    End Function

    Private Function FindItem(ByVal Items As ToolStripItemCollection, ByVal Name As String) As ToolStripItem
        For Each I As ToolStripItem In Items
            If I.Name = Name Then Return I
            If TypeOf I Is ToolStripDropDownItem Then
                Dim Inner As ToolStripItem = FindItem(CType(I, ToolStripDropDownItem).DropDownItems, Name)
                If Inner IsNot Nothing Then Return Inner
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>Clicks a cell of a Telerik grid (its row becomes the current one), as the user does.</summary>
    Friend Sub ClickCell(ByVal Grid As Telerik.WinControls.UI.RadGridView, ByVal Column As String, ByVal Row As Integer)
        Grid.CurrentRow = Grid.Rows(Row)
        ClickCell(Grid.Controls.OfType(Of DataGridView).First, Column, Row)
    End Sub

    ''' <summary>A menu item of a form's context menu (a component, not among its controls).</summary>
    Friend Function MenuOf(ByVal Frm As Form, ByVal Name As String) As ToolStripMenuItem
        Return CType(Frm.GetType.GetProperty(Name, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public).GetValue(Frm), ToolStripMenuItem)
    End Function

    ''' <summary>Runs a control's protected On... method (the event as the control raises it).</summary>
    Friend Sub Raise(ByVal Target As Object, ByVal Method As String, ByVal Args As Object)
        Target.GetType.GetMethod(Method, Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Public, Nothing, {Args.GetType}, Nothing).Invoke(Target, {Args})
    End Sub

    ''' <summary>
    ''' Tells the lookup caches on disk that these tables changed, as the host's UpdateKey_&lt;table&gt;
    ''' procedures do: a new key for each in SyncKeys.
    ''' </summary>
    Friend Sub Touch(ByVal ParamArray Tables() As String)
        For Each T As String In Tables
            CoreSql("delete from SyncKeys where TableName=@t; insert into SyncKeys (TableName, KeyValue) values (@t, convert(nvarchar(50), newid()))", "@t", T)
        Next
    End Sub

    ''' <summary>
    ''' A session that may pick documents (permission 415) and a new active store "Store K" that
    ''' FrmPickDoc's store box lists; gives back the store's code.
    ''' </summary>
    Friend Function PickDocStore(ByVal K As String) As Integer
        StartSession()
        SoftexEngine.GrantedPermissions.Add(415)
        Dim Store As Integer = InsertRow("stores", "Name", "Store " & K, "Status", 1, "Branch", -1)
        Touch("stores")
        Return Store
    End Function

    ''' <summary>
    ''' Forgets what settings.xml keeps for a form (its text boxes from the last close), as on a
    ''' machine where the form was never used.
    ''' </summary>
    Friend Sub ForgetSettings(ByVal FormName As String)
        Dim File As String = SoftexEngine.FormSettings.SettingsFile
        If Not IO.File.Exists(File) Then Return
        Dim Doc As XDocument = XDocument.Load(File)
        Doc.Root.Elements("setting").Where(Function(x) CStr(x.Attribute("key")).StartsWith(FormName & ".")).Remove()
        Doc.Save(File)
    End Sub

    ''' <summary>Saves a copy of the screen as SCREEN_SHOTS/Name.png when SCREEN_SHOTS is set.</summary>
    Friend Sub Shot(ByVal Frm As Form, ByVal Name As String)
        Dim Folder As String = Environment.GetEnvironmentVariable("SCREEN_SHOTS")
        If String.IsNullOrEmpty(Folder) Then Return
        Idle()
        Frm.Activate()
        Idle()
        Using B As New Bitmap(Frm.Width, Frm.Height)
            Using G As Graphics = Graphics.FromImage(B)
                G.CopyFromScreen(Frm.Location, Point.Empty, Frm.Size)
            End Using
            IO.Directory.CreateDirectory(Folder)
            B.Save(IO.Path.Combine(Folder, Name & ".png"), Imaging.ImageFormat.Png)
        End Using
    End Sub

End Module

''' <summary>
''' Acts in a modal window the screen opens (a dialog), as the user would: each time a window named
''' Name shows, runs Act on it once, from a timer on the test's thread while the modal window runs
''' its message loop. A window is named by its Name or its type's name (Mono's file dialogs:
''' "DialogForm").
''' </summary>
Friend Class WhenOpen
    Implements IDisposable

    Private ReadOnly Name As String
    Private ReadOnly Act As Action(Of Form)
    Public Done As Integer
    Private ReadOnly Seen As New HashSet(Of Form), Sighted As New HashSet(Of Form)
    Private WithEvents Tick As New Timer With {.Interval = 50}

    Public Sub New(ByVal Name_ As String, ByVal Act_ As Action(Of Form))
        Name = Name_
        Act = Act_
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            If F.Visible AndAlso (F.Name = Name OrElse F.GetType.Name = Name) AndAlso F.Modal AndAlso Not Seen.Contains(F) Then
                ' Acts from the tick after the one that first saw the window: a Load that lets the
                ' timer run (DoEvents) has ended by then, as it has before a user can act.
                If Sighted.Add(F) Then Return
                Tick.Stop()
                Seen.Add(F)
                Done += 1
                Act(F)
                Tick.Start()
                Return
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub

    ''' <summary>Answers a save-file dialog (Mono's) with the file name, and presses Save.</summary>
    Public Shared Function SaveAs(ByVal FileName As String) As WhenOpen
        Return New WhenOpen("DialogForm", Sub(D)
                                              D.Controls.OfType(Of ComboBox).First(Function(C) C.DropDownStyle = ComboBoxStyle.DropDown).Text = FileName
                                              D.Controls.OfType(Of Button).First(Function(B) B.Text = "Save").PerformClick()
                                          End Sub)
    End Function

End Class
