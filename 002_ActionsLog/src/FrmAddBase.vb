' Provides a base dialog whose save and exit buttons, each mirrored by a picture box, either call
' the overridable SaveData hook or close the form, setting the shared IfCancel flag first. The
' title label works as a drag handle, and when EnableResize is set a double-click on it toggles
' between maximized and the size captured at load. On load the controls are cleared unless
' DisableClear is set. When DisableLastSettings is False, FormSettings is used to load settings
' into the form on first show and save them on closing, with position and size turned off both
' times.
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.mod_lang
Public Class FrmAddBase
    'If the form is Saving data, we don't need to clear controls values.
    'Ability to resize the form with max size, and double click on form caption to return its original size
    Private LastImage As Image
    Private FrmSettings As New FormSettings
    ''' <summary>
    ''' Must be set True before Load runs, or Load passes the whole form to ClearAll.
    ''' </summary>
    Public DisableClear As Boolean = False
    ''' <summary>
    ''' Defaults to True, so settings are neither loaded nor saved unless a derived form sets this
    ''' to False before the form is shown.
    ''' </summary>
    Public DisableLastSettings As Boolean = True
    Protected EnableResize As Boolean = False
    Protected OrigSize As Size
    ''' <summary>
    ''' Kept in screen coordinates so the drag delta is measured against a fixed frame.
    ''' </summary>
    Private lastPosition As Point

    Private Sub FrmAddBase_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Captured before anything else can resize the form, this is the reference size used by
        ' the double-click toggle.
        OrigSize = Me.Size
        btnexit.Image = SharedResources.ICNDelete
        btnsave.Image = SharedResources.ICNright
        If DisableClear = False Then
            Softex_Library_Variables_and_Routines.ClearAll(Me)
        End If
        Me.WindowState = System.Windows.Forms.FormWindowState.Normal
    End Sub
    ''' <summary>
    ''' Empty here; derived forms override it to do the saving, reached through btnsave, the save
    ''' image and F2.
    ''' </summary>
    Protected Overridable Sub SaveData()

    End Sub
    Private Sub lbltitle_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseMove
        Dim dx As Integer
        Dim dy As Integer
        Dim pt As Point

        Try

            If e.Button = System.Windows.Forms.MouseButtons.Left Then
                ' The pointer is converted to screen coordinates because client coordinates shift
                ' as the form moves. Example: with lastPosition (100,50) and pt (110,45), dx is 10
                ' and dy is -5, so the form moves 10 right and 5 up, and pt becomes the next
                ' reference.
                pt = Me.PointToScreen(New Point(e.X, e.Y))
                dx = pt.X - lastPosition.X
                dy = pt.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + dx, Me.Location.Y + dy)
                lastPosition = pt
            End If

        Catch ex As Exception
            Dim str As String = ex.ToString
            Softex_Library_Variables_and_Routines.LogError(str)
        End Try
    End Sub
    Private Sub lbltitle_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs) Handles lbltitle.DoubleClick
        If EnableResize Then
            ' The comparison is exact, so any other size, including the maximized one, takes the
            ' restore branch, which resets both WindowState and Size.
            If Me.Size.Equals(OrigSize) Then
                Me.WindowState = FormWindowState.Maximized
            Else
                Me.WindowState = FormWindowState.Normal
                Me.Size = OrigSize
            End If
        End If
    End Sub

    Private Sub lbltitle_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseDown
        If e.Button = System.Windows.Forms.MouseButtons.Left Then
            ' Seeds the drag origin. Without it the first MouseMove would measure from the end of
            ' the previous drag, or from (0,0).
            lastPosition = Me.PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub

    Private Sub FrmAddBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' F2 goes through the save button's own click path, and any error is ignored.
        On Error Resume Next
        If e.KeyCode = Keys.F2 Then btnsave.PerformClick()
    End Sub

    Public Sub LockMe()
        Me.Cursor = System.Windows.Forms.Cursors.WaitCursor
        Me.Enabled = False
    End Sub

    Public Sub UnLockMe()
        Me.Cursor = System.Windows.Forms.Cursors.Arrow
        Me.Enabled = True
    End Sub

    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        ' Records that save, not exit, was chosen before control passes to SaveData.
        IfCancel = False
        SaveData()
    End Sub

    Private Sub btnexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexit.Click
        ' Set before Close so the flag already reads True while the form is closing.
        IfCancel = True
        Me.Close()
    End Sub


    Private Sub saveimage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles saveimage.Click
        ' Routes through btnsave so the image follows the same path, including IfCancel.
        btnsave.PerformClick()
    End Sub

    Private Sub closeimage_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles closeimage.Click
        btnexit.PerformClick()
    End Sub
    ''' <summary>
    ''' Only read in this class, when it is written out on closing.
    ''' </summary>
    Private AllowTopMost As Boolean = True

    Private Sub FrmAddBase_FormClosing(ByVal sender As Object, ByVal e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        Try
            ' The key is "AllowTopMost" followed by the form's Name, giving each form its own
            ' entry. Errors are swallowed so closing is never blocked.
            xmlSettings.WriteXML(Application.StartupPath & "\settings.xml", "AllowTopMost" & Me.Name, CStr(AllowTopMost))
        Catch ex As Exception

        End Try
        ' Leaving here also skips the MDI parent repaint below.
        If DisableLastSettings Then Exit Sub
        With FrmSettings
            .FormPosition = False ''dont save position
            .FormSize = False ''dont save size
            .SaveForm(Me)
        End With
        If Me.MdiParent Is FrmMain Then FrmMain.Invalidate()
    End Sub
    ''' <summary>
    ''' Ensures settings are loaded only the first time the form's visibility changes.
    ''' </summary>
    Private Firsttime As Boolean = True
    Private Sub FrmAddBase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged

        ' VisibleChanged also fires when the form is hidden, so Firsttime prevents a second load.
        If Firsttime AndAlso DisableLastSettings = False Then
            With FrmSettings
                .FormPosition = False
                .FormSize = False
                .LoadtoForm(Me)
            End With
            Firsttime = False
        End If
    End Sub

    Private Sub closeimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles closeimage.MouseDown
        ' Remembers the image shown before the press so MouseUp can restore it.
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
        ' Restores the image saved at MouseDown, which may be the hover image set on MouseEnter.
        CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
    End Sub

    Private Sub saveimage_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles saveimage.MouseDown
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
        CType(sender, System.Windows.Forms.PictureBox).Image = LastImage
    End Sub

    Private Sub btnsave_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles btnsave.VisibleChanged
        ' Keeps the save image hidden or shown in step with the real save button.
        saveimage.Visible = btnsave.Visible
    End Sub
End Class
