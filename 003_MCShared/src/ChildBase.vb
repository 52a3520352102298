' Base window for record-editing child forms: a toolbar, a record list (list1) and a detail area
' (tab1), with empty overridable hooks that subclasses fill with the real data work. Toolbar
' clicks and the F1–F5 and F12 keys all lead into those hooks. Change tracking keeps a string
' snapshot of tab1's values, taken after each load or save, and compares it with the live values
' to tell whether the shown record was edited. Choosing another list row checks that snapshot
' first and can save the old row before the new one loads, with ShowITem keeping nested selection
' events from loading items.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Public Class ChildBase
    ''' <summary>
    ''' Snapshot of GetControlsValue(tab1) from the last load or save; an empty string means nothing
    ''' is being tracked, so no unsaved-changes check fires.
    ''' </summary>
    Public LastLoadValues As String = "" 'used for the save alert
    ''' <summary>
    ''' List index of the record now loaded in tab1; -1 means none, so any selection counts as a
    ''' change.
    ''' </summary>
    Dim LastSelectedIndex As Integer = -1 ' used for form alerts 
    ''' <summary>
    ''' While False, list selection changes neither prompt nor load an item; it is cleared around
    ''' programmatic selection changes.
    ''' </summary>
    Protected ShowITem As Boolean = True
    Protected TopPanelHeight As Integer = 48

#Region "Form Changes Trackers"

    ''' <summary>
    ''' TopPanelHeight is already 48 here because field initializers run right after MyBase.New,
    ''' before this body.
    ''' </summary>
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.

        InitializeComponent()
        'Add any initialization after the InitializeComponent() call.
        If Not Me.DesignMode Then
            Me.SuspendLayout()
            With TopPanel_ChildBase
                .Height = TopPanelHeight
                .SendToBack()
            End With

            ' F3 is handled by this form's own KeyUp, which opens FindAdv.
            list1.EnableF3Search = False

            Me.ResumeLayout()
        End If


    End Sub

    ''' <summary>
    ''' Loaddata runs before ApplySecurity, so the hook's data is in place when security is applied.
    ''' </summary>
    Private Sub ChildBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        If Not Me.DesignMode Then
            Loaddata()
            ApplySecurity()
        End If


    End Sub

    Protected Sub StopChangesTracking()
        LastLoadValues = ""
        LastSelectedIndex = -1
    End Sub

    ''' <summary>
    ''' Returns False while tracking is off (empty snapshot), even if the fields have been edited.
    ''' </summary>
    Protected ReadOnly Property IsFormChangedFromLastLoad() As Boolean
        Get
            If Me.LastLoadValues.Length = 0 Then
                Return False
            ElseIf LastLoadValues <> GetControlsValue(tab1) Then
                Return True
            End If
            Return False
        End Get
    End Property
#End Region

#Region "Form Components Access Properties"
    ''' <summary>
    ''' These read-only properties give subclasses access to the designer's toolbar buttons and
    ''' record list.
    ''' </summary>
    Protected ReadOnly Property RadBtnAddNew() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnaddnew
        End Get
    End Property

    Protected ReadOnly Property RadBtnSaveData() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnsave
        End Get
    End Property

    Protected ReadOnly Property RadBtnDelete() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btndelete
        End Get
    End Property

    Protected ReadOnly Property RadBtnFind() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnfind
        End Get
    End Property

    Protected ReadOnly Property RadBtnRefresh() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnrefresh
        End Get
    End Property

    Protected ReadOnly Property RadBtnExit() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnexit
        End Get
    End Property

    Protected ReadOnly Property RadBtnHelp() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.btnhelp
        End Get
    End Property

    Protected ReadOnly Property FormListx() As SoftexEngine.SoftexCTLS2.ListX2
        Get

            Return Me.list1
        End Get
    End Property
#End Region

#Region "Subs To Override With Business Logic"

    ''' <summary>
    ''' Empty hooks; a subclass overrides the ones its form needs, and unoverridden keys or buttons
    ''' do nothing.
    ''' </summary>
    Protected Overridable Sub LoadItem()
    End Sub
    Protected Overridable Sub Loaddata()
    End Sub
    Protected Overridable Sub SaveData()
    End Sub
    Protected Overridable Sub ShowHelp()
    End Sub
    Protected Overridable Sub FindAdv()
        ' The detail area stays hidden, and ShowITem stays False, while the search runs, so
        ' selection changes made by FindX neither prompt nor load.
        tab1.Hide()
        ShowITem = False
        FindX(list1)
        ShowITem = True
        list1.Focus()

        ' Clearing the snapshot drops tracking for the previous record; tab1 is shown again only
        ' when a code was found.
        Me.LastLoadValues = ""
        If list1.GetCodex <> Nothing Then
            LoadItem()
            tab1.Show()
        End If

    End Sub
    Protected Overridable Sub Deleteitem()
    End Sub
    Protected Overridable Sub addnew()
    End Sub
#End Region

#Region "Common Form Events"

    Private Sub ChildBase_Resize(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Resize
        If IsNothing(FrmMain) = False Then FrmMain.Invalidate()
        Me.Panel1.Invalidate()

    End Sub

    Private Sub ChildBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
#Region "Form Inputs"
        ' Keys another handler already marked as handled are ignored.
        If e.Handled = False Then
            Select Case e.KeyCode
                Case Keys.F1
                    If btnaddnew.Enabled Then
                        addnew()
                    End If
                Case Keys.F2
                    Try
                        If btnsave.Visible And btnsave.Enabled Then
                            ' Saves only when untracked or edited; pressing F2 twice in a row with
                            ' no edits saves once.
                            If LastLoadValues.Length = 0 Or LastLoadValues <> GetControlsValue(tab1) Then
                                SaveData()
                                Me.LastLoadValues = GetControlsValue(tab1)
                                LastSelectedIndex = list1.SelectedIndex
                            End If
                        End If
                    Catch ex As Exception
                        ' On failure the snapshot is not refreshed, so the record still counts as
                        ' changed.
                        MsgBox("Please check your data, Errors occured while saving")
                    End Try
                Case Keys.F3
                    ' Marks F3 handled before the search opens.
                    e.Handled = True
                    FindAdv()
                Case Keys.F4
                    If btndelete.Enabled Then
                        Deleteitem()
                    End If
                Case Keys.F5
                    Loaddata()
                Case Keys.F12
                    list1.Select()
            End Select
        End If

#End Region


    End Sub

#Region "Toolbar Button Clicks"
    Private Sub btnrefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrefresh.Click
        Loaddata()
    End Sub

    ''' <summary>
    ''' Unlike F2, the button saves even when nothing changed, then re-bases the snapshot and the
    ''' loaded index.
    ''' </summary>
    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        SaveData()
        Me.LastLoadValues = GetControlsValue(tab1)
        LastSelectedIndex = list1.SelectedIndex
    End Sub

    Private Sub btnexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexit.Click

        Me.Close()

    End Sub

    Private Sub btndelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndelete.Click
        ' Tracking is cleared first so the selection change caused by the delete does not ask to
        ' save the removed record.
        LastLoadValues = ""
        Deleteitem()
    End Sub

    Private Sub btnfind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfind.Click
        FindAdv()
    End Sub

    Private Sub btnaddnew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnaddnew.Click
        addnew()
    End Sub

    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        ShowHelp()
    End Sub
#End Region

    Private Sub list1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles list1.SelectedIndexChanged

        If ShowITem = True Then
            ' Prompts only when tracking is on, the user moved to a different row and saving is
            ' allowed.
            If LastLoadValues.Length > 0 And (list1.SelectedIndex <> LastSelectedIndex) And btnsave.Visible And btnsave.Enabled Then
                Dim sel As Integer
                If LastLoadValues <> GetControlsValue(tab1) Then
                    If SoftexLangEngine.GlobalFunctions.ShowTextConfirm(MC_SharedTranslation.MC_Translation.Confirmation_Common_Messages.Conf_ChangedOfCurrentRecordNotSaved_WouldYouLikeToSaveChangesBeforeLoadingOtherItems, Nothing) = True Then
                        Try
                            ShowITem = False
                            ' Example: editing row 2 and clicking row 5 gives sel = 5; the list
                            ' goes back to row 2 with loading off so SaveData works on the record
                            ' being edited.
                            sel = list1.SelectedIndex
                            list1.SelectedIndex = LastSelectedIndex
                            SaveData()
                            ' With the snapshot cleared, reselecting row 5 fires this handler
                            ' again without a prompt; that nested call loads row 5 and sets
                            ' LastSelectedIndex to 5.
                            LastLoadValues = ""
                            ShowITem = True
                            list1.SelectedIndex = sel
                        Catch ex As Exception
                            ' If SaveData throws, the list stays on the previous row; the check
                            ' below then finds the index equals LastSelectedIndex and loads
                            ' nothing, so the edits stay on screen.
                            ShowITem = True
                        End Try
                    End If
                End If
            End If

            If ShowITem Then
                ' Same row as loaded, for example after the nested reload above or a reselect;
                ' nothing is reloaded. If the user declined saving, this branch discards the edits
                ' by loading the new row.
                If list1.SelectedIndex = LastSelectedIndex Then
                Else
                    LoadItem()
                    LastSelectedIndex = list1.SelectedIndex
                    ' The snapshot is taken after LoadItem fills tab1, so only later user edits
                    ' make the values differ.
                    LastLoadValues = GetControlsValue(tab1)
                    tab1.Show()
                    tab1.Invalidate()
                End If

            End If
        End If
    End Sub

    Private Sub Splitter1_SplitterMoved(ByVal sender As Object, ByVal e As System.Windows.Forms.SplitterEventArgs) Handles Splitter1.SplitterMoved
        tab1.Invalidate()
    End Sub

    ''' <summary>
    ''' Fills the splitter with a diagonal blue gradient; drawing errors are logged rather than
    ''' thrown.
    ''' </summary>
    Private Sub Splitter1_Paint(ByVal sender As Object, ByVal e As PaintEventArgs)
        Try
            e.Graphics.SmoothingMode = Drawing2D.SmoothingMode.HighSpeed
            Dim grad As New Drawing2D.LinearGradientBrush(Splitter1.ClientRectangle, Color.FromArgb(113, 171, 209), Color.FromArgb(52, 117, 161), Drawing2D.LinearGradientMode.ForwardDiagonal)
            e.Graphics.FillRectangle(grad, Splitter1.ClientRectangle)
            grad.Dispose()
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub

#End Region

    Private Sub btnmenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmenu.Click
        Try
            If Not IsNothing(Me.btnmenu.ContextMenuStrip) Then
                ' The menu opens 10 pixels below the button's top-left corner, and only when one
                ' is assigned.
                btnmenu.ContextMenuStrip.Show(Me.btnmenu, New Point(0, 10))
            End If
        Catch ex As Exception
            LogError(ex.ToString)
        End Try
    End Sub
    ''' <summary>
    ''' Builds a language mirror keyed by this form's name, the default language and the running
    ''' assembly's name and version, and passes it this form and its tooltip; Using disposes the
    ''' mirror afterwards.
    ''' </summary>
    Private Sub TranslateBaseForm_Code()
        'Translate opened window controls 
        Using lang As New SoftexLangEngine.Mirror(Me.Name, StartupRoutines.DefaultLang, System.Reflection.Assembly.GetExecutingAssembly.GetName.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.ToString)
            lang.getFormData(Me, ToolTip1, Nothing, Nothing)
        End Using

    End Sub
End Class
