' Provides a base add/edit dialog whose constructor clears its controls (unless DisableClear is
' set), restores normal window state and translates the help link. Dragging the title label moves
' the form, and F2 acts like clicking Save. Save and Exit set the shared IfCancel flag, then call
' the overridable SaveData or close the form. Unless DisableLastSettings is set, stored form
' settings are loaded on the first visibility change and saved on closing, with position and size
' excluded both times.
Imports MC_SharedTranslation
Imports ActionsLog
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Public Class AddBase
    ''' <summary>
    ''' DisableLastSettings skips both the load in VisibleChanged and the save in Closing.
    ''' </summary>
    Public DisableClear As Boolean = False, DisableLastSettings As Boolean = False
    ''' <summary>
    ''' Set after the first settings load so that later show/hide toggles do not reload settings
    ''' over user edits.
    ''' </summary>
    Dim Firsttime As Boolean = False

    Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        If Not Me.DesignMode Then

            If DisableClear = False Then
                ClearAll(Me)
            End If

            Me.WindowState = FormWindowState.Normal
        End If
        If Not Me.DesignMode Then TranslateMe_BaseForm()

    End Sub

    ''' <summary>
    ''' Kept in screen coordinates because the form moves during the drag, which would shift client
    ''' coordinates under the cursor.
    ''' </summary>
    Dim lastPosition As Point
    Private Sub AddBase_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseDown
        If e.Button = Windows.Forms.MouseButtons.Left Then
            lastPosition = Me.PointToScreen(New Point(e.X, e.Y))
        End If
    End Sub
    ''' <summary>
    ''' Each move applies only the delta since the previous event. For example, last (100,50) and
    ''' new (110,45) shift the form by +10,-5, and lastPosition becomes (110,45).
    ''' </summary>
    Private Sub AddBase_MouseMove(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles lbltitle.MouseMove
        Try
            If e.Button = Windows.Forms.MouseButtons.Left Then
                Dim newpoint As Point = Me.PointToScreen(New Point(e.X, e.Y))
                Dim deltax As Integer = newpoint.X - lastPosition.X
                Dim deltay As Integer = newpoint.Y - lastPosition.Y
                Me.Location = New Point(Me.Location.X + deltax, Me.Location.Y + deltay)
                lastPosition = newpoint
            End If
        Catch ex As Exception
            Dim Error_Info As String = ex.ToString
            LogError(Error_Info)
        End Try
    End Sub

    ''' <summary>
    ''' F2 goes through PerformClick, so it also resets IfCancel before SaveData, just like a real
    ''' click.
    ''' </summary>
    Private Sub addbase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        Try

            If e.KeyCode = Windows.Forms.Keys.F2 Then
                BtnSave.PerformClick()
            End If
        Catch ex As Exception
            Dim ex1 As String = ex.ToString
            LogError(ex1)
        End Try
    End Sub

    ''' <summary>
    ''' A fixed-border MDI child is not left maximized: it is put back to Normal and the parent is
    ''' repainted to clear leftover drawing.
    ''' </summary>
    Private Sub AddBase_SizeChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.SizeChanged
        Try
            If Me.IsMdiChild = True Then
                If Me.WindowState = FormWindowState.Maximized Then
                    If Me.FormBorderStyle = FormBorderStyle.FixedSingle Then
                        Me.WindowState = FormWindowState.Normal
                        If Not IsNothing(Me.MdiParent) Then
                            Me.MdiParent.Invalidate()
                        End If
                    End If
                End If
            End If
        Catch ex As Exception
            Dim ex1 As String = ex.ToString & ":: @MC_Shared.AddBase.AddBase_SizeChanged"
            LogError(ex1)
        End Try
    End Sub
    Private Sub addbase_VisibleChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.VisibleChanged
        ' A dialog that hides itself ends its ShowDialog. Mono enables the forms ShowDialog disabled
        ' only when the dialog closes, so it is closed too (a closed dialog is not disposed: the
        ' caller still reads it).
        If Not Me.Visible AndAlso Me.Modal Then Me.Close()
        ' VisibleChanged fires on both show and hide, and Firsttime limits the load to the first
        ' call.
        If DisableLastSettings = False Then
            If Firsttime = False Then
                With New SoftexEngine.FormSettings
                    .FormPosition = False
                    .FormSize = False
                    .LoadtoForm(Me)

                End With
                Firsttime = True
            End If
        End If
    End Sub
    ''' <summary>
    ''' Empty hook that derived forms override; the Save button and F2 reach it.
    ''' </summary>
    Protected Overridable Sub SaveData()

    End Sub
    ''' <summary>
    ''' Empty overridable hook.
    ''' </summary>
    Protected Overridable Sub CancelData()

    End Sub
    ''' <summary>
    ''' Focusing a throwaway TextBox takes focus from the current editor, so that editor's leave and
    ''' validation handlers run before the data is read.
    ''' </summary>
    Protected Overridable Sub CommitChanges()
        Using Commiter As New TextBox
            Me.Controls.Add(Commiter)
            Commiter.Focus()
            Commiter.Select()
            Me.Controls.Remove(Commiter)
            Commiter.Dispose()
        End Using
    End Sub

    Protected ReadOnly Property BtnSave_ControlAccess() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.BtnSave
        End Get
    End Property
    Protected ReadOnly Property BtnCancel_ControlAccess() As Telerik.WinControls.UI.RadButton
        Get
            Return Me.BtnExit
        End Get
    End Property
    Protected ReadOnly Property LinkHelp_ControlAccess() As LinkLabel
        Get
            Return Me.LinkHelp
        End Get
    End Property

    ''' <summary>
    ''' Moves Save into Exit's slot and clears CancelButton, so Escape no longer closes the form.
    ''' </summary>
    Public Sub DisableFormCancel()
        Me.BtnExit.Enabled = False
        Me.BtnSave.Left = Me.BtnExit.Left
        Me.BtnExit.Hide()
        Me.CancelButton = Nothing
    End Sub

    Private Sub addbase_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles Me.Closing
        If Me.DisableLastSettings = False Then

            ' Only form values are saved, matching the load that also excludes position and size.
            With New SoftexEngine.FormSettings
                .FormPosition = False
                .FormSize = False
                .SaveForm(Me)
            End With

            ' The main form is repainted only when it is this form's MDI parent.
            If Not IsNothing(SoftexEngine.Softex_Library_Variables_and_Routines.FrmMain) Then
                If Me.MdiParent Is SoftexEngine.Softex_Library_Variables_and_Routines.FrmMain Then
                    SoftexEngine.Softex_Library_Variables_and_Routines.FrmMain.Invalidate()
                End If
            End If

        End If
    End Sub

    Private Sub LinkHelp_LinkClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.LinkLabelLinkClickedEventArgs) Handles LinkHelp.LinkClicked

    End Sub

    ''' <summary>
    ''' IfCancel is shared state; callers read it to learn whether the dialog ended through Save or
    ''' Exit.
    ''' </summary>
    Private Sub BtnSave_Rad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnSave.Click
        SoftexEngine.Softex_Library_Variables_and_Routines.IfCancel = False
        SaveData()
    End Sub

    Private Sub BtnExit_Rad_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BtnExit.Click
        SoftexEngine.Softex_Library_Variables_and_Routines.IfCancel = True
        Me.Close()
    End Sub

    Private Sub TranslateMe_BaseForm()
        LinkHelp.Text = MC_Translation.ButtonFaces.Help()
    End Sub

    Dim FormDefaultBAckColor As Color = Color.SteelBlue
    ''' <summary>
    ''' The active form shows SteelBlue and an inactive one DarkGray, which marks the focused dialog
    ''' among MDI children.
    ''' </summary>
    Private Sub Form_activated(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Activated
        Me.BackColor = FormDefaultBAckColor
    End Sub
    Private Sub Form_Deactivate(ByVal sender As Object, ByVal e As EventArgs) Handles Me.Deactivate
        Me.BackColor = Color.DarkGray
    End Sub
End Class
