' Addbase is a base dialog form that derived forms extend by overriding SaveData and ShowHelp. The
' constructor builds localized tooltip text, then applies form data through Mirror. Saving and
' cancelling go through btnsave and btnexit, which can be triggered by F2 and Escape or by the
' saveimage and closeimage picture boxes; each path sets IfCancel before SaveData runs or the form
' closes. Last settings are loaded once, on the first visibility change, and saved on closing,
' with position and size excluded both times. Dragging the title label moves the form.
Imports SoftexLangEngine
Imports SoftexEngine

Public Class Addbase
#Region "Variables"
    Dim re As ResourcesEngine
#End Region
    Sub buildCode()
        '//Basic
        re = New ResourcesEngine(Me.Name, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
        ' When StartBuild returns True, tooltips are added only for the English case, so any other
        ' Lang value reaches EndBuild with nothing added.
        If re.StartBuild = True Then
            Select Case Lang
                Case SoftexLanguagesEnum.En
                    re.BuildText(Me.btnsave.Name, ResourcesEngine.TextType.ToolTip, "Save = F2", "")
                    re.BuildText(btnexit.Name, ResourcesEngine.TextType.ToolTip, "Cancel = ESC", "")
            End Select
            re.EndBuild()
        End If

        '//Mirror
        Using m As New Mirror(Me.Name, DefaultLang, System.Reflection.Assembly.GetExecutingAssembly.GetName().Name, System.Reflection.Assembly.GetExecutingAssembly().GetName().Version.ToString)
            m.getFormData(Me, Me.ToolTip1, Nothing, Nothing)
        End Using
    End Sub


#Region "Variables"
    ''' <summary>
    ''' Set these flags before the form loads or is shown, because Load and VisibleChanged read them
    ''' only at those times.
    ''' </summary>
    Public DisableClear As Boolean = False
    Public DisableLastSettings As Boolean = False
    Dim Firsttime As Boolean = True
    Dim LastImage As Image
#End Region

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

        '//Build the code
        buildCode()

    End Sub

    Private lastPosition As Point
    ''' <summary>
    ''' Stores the press point in screen coordinates, so the later moves can be compared with it
    ''' even after the form itself has moved.
    ''' </summary>
    Private Sub AddBase_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            lastPosition = Me.PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub AddBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim currentPosition As Point = Me.PointToScreen(New Point(e.X, e.Y))
                ' The offset is taken from the previous mouse point, not the first press. For
                ' example, a move from (300,200) to (310,195) shifts the form by 10 right and 5
                ' up, and the stored point is then updated so the same offset is not added twice.
                Dim x As Int32 = currentPosition.X - lastPosition.X
                Dim y As Int32 = currentPosition.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + x, Me.Location.Y + y)
                lastPosition = currentPosition
            End If
        Catch ex As Exception
            'Log Error
            LogError(ex.ToString)
        End Try
    End Sub

   
    Private Sub addbase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.VisibleChanged
        ' VisibleChanged fires both when the form is shown and when it is hidden, so Firsttime
        ' makes sure settings are loaded only once.
        If Not DisableLastSettings Then
            If Firsttime = True Then
                Using x As New FormSettings
                    With x
                        .FormPosition = False
                        .FormSize = False
                        .LoadtoForm(Me)
                    End With
                End Using
                Firsttime = False
            End If
        End If
    End Sub

    Private Sub addbase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Load
        ' The form starts out counted as cancelled, so closing it by any path other than btnsave
        ' leaves IfCancel True.
        IfCancel = True
        ' The buttons are moved out of view but stay Visible and Enabled, so the F2 check and
        ' PerformClick still work through the keys and the image boxes.
        btnsave.Left = -200
        btnexit.Left = -200
        BaseBottomPanel.Height = 41
        If Not DisableClear Then
            ClearAll(Me)
        End If
        lbltitle.Left = 10
        Me.WindowState = FormWindowState.Normal
    End Sub

    ''' <summary>
    ''' Disables the whole form so input is blocked while work runs. Each call needs a matching
    ''' UnLockMe, or the form stays disabled.
    ''' </summary>
    Sub LockMe()
        Me.Cursor = Cursors.WaitCursor
        Me.Enabled = False

    End Sub

    Sub UnLockMe()
        Me.Cursor = Cursors.Arrow
        Me.Enabled = True
    End Sub

    ''' <summary>
    ''' Empty in the base class, so btnsave and F2 have no effect until a derived form overrides
    ''' this.
    ''' </summary>
    Protected Overridable Sub SaveData()
    End Sub

    Protected Overridable Sub ShowHelp()
    End Sub
    Private Sub addbase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try
            Select Case e.KeyCode
                Case Windows.Forms.Keys.F2
                    ' F2 is ignored while a derived form has disabled or hidden btnsave. DoEvents
                    ' lets pending messages run before the click.
                    If Me.btnsave.Enabled And Me.btnsave.Visible Then
                        Application.DoEvents()
                        Me.btnsave.PerformClick()
                    End If
                Case Windows.Forms.Keys.Escape
                    IfCancel = True
                    Me.Close()
                    ' Marks the key as handled after Close starts.
                    e.Handled = True

            End Select
        Catch ex As Exception
            'Log Error
            LogError(ex.ToString)
        End Try
    End Sub

    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        IfCancel = False
        ' Moving focus to the button first means the control being edited gets its Leave and
        ' validation events before SaveData reads it.
        btnsave.Focus()
        SaveData()
    End Sub

    Private Sub btnexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexit.Click
        IfCancel = True
        Me.Close()
    End Sub

    Private Sub addbase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Settings are saved whether the form was saved or cancelled.
        If Not DisableLastSettings Then
            Using x As New FormSettings
                With x
                    .FormPosition = False
                    .FormSize = False
                    .SaveForm(Me)
                End With
            End Using
        End If
    End Sub

    Private Sub saveimage_Click(ByVal sender As Object, ByVal e As EventArgs) Handles saveimage.Click
        btnsave.PerformClick()
    End Sub

    Private Sub closeimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closeimage.MouseDown
        ' The image before the press is kept so MouseUp can restore it, but only while the form
        ' or one of its controls has focus.
        LastImage = CType(sender, System.Windows.Forms.PictureBox).Image
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.cancel_down
    End Sub

    Private Sub closeimage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.MouseEnter
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.cancel_over
    End Sub

    Private Sub closeimage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.MouseLeave
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.btn_cancel
    End Sub

    Private Sub closeimage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closeimage.MouseUp
        If Me.ContainsFocus Then
            CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
        End If
    End Sub

    Private Sub saveimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles saveimage.MouseDown
        ' LastImage is shared with closeimage, which works because only one image box can be
        ' pressed at a time.
        LastImage = CType(sender, System.Windows.Forms.PictureBox).Image
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.ok_down
    End Sub

    Private Sub saveimage_MouseEnter(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveimage.MouseEnter
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.ok_over
    End Sub

    Private Sub saveimage_MouseLeave(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveimage.MouseLeave
        CType(sender, System.Windows.Forms.PictureBox).Image = My.Resources.btn_ok
    End Sub

    Private Sub saveimage_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles saveimage.MouseUp
        ' Without focus the image is left as it is, so the next MouseEnter or MouseLeave sets it
        ' again.
        If Me.ContainsFocus Then
            CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
        End If
    End Sub

    Private Sub closeimage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.Click
        btnexit.PerformClick()
    End Sub

    Private Sub LinkHelp_LinkClicked(ByVal sender As Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkHelp.LinkClicked
        ' Empty in the base class unless a derived form overrides it.
        ShowHelp()
    End Sub
End Class
