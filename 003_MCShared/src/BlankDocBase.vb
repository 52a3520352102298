' Base form for a toolbar-driven screen. It supplies add, save, delete, find, refresh, help, exit
' and menu buttons plus F-key shortcuts, and routes each one to an empty overridable hook that a
' derived form fills in. Loading clears the controls unless DisableClear is set, then calls
' StyleME, Loaddata and LoadItem in that order before fixing the top panel's size and colour.
' Closing asks for confirmation when either AskBeforeExit or its overridable function says so.
' Derived forms can reach the buttons through read-only properties or hide them through the helper
' methods.
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Softex_Library_Functions
Imports SoftexEngine.Softex_Library_Form_Functions
Imports System.Windows.Forms
Imports SoftexEngine

Public Class BlankDocBase
    Inherits MCBaseForm

    Private LastImage As Image

#Region "Properties"
    ''' <summary>
    ''' When set to False, selection changes in the list handler no longer call LoadItem.
    ''' </summary>
    Protected ShowITem As Boolean = True
    Public DisableClear As Boolean = False
#End Region

#Region "Events"


#Region "Form Events"
    Private FirstTime As Boolean = False

    ''' <summary>
    ''' OrElse means the overridable function is not called at all when this field is already True.
    ''' </summary>
    Protected AskBeforeExit As Boolean = False

    Private Sub BlankDocBase_FormClosing(ByVal sender As Object, ByVal e As FormClosingEventArgs) Handles Me.FormClosing
        If AskBeforeExit OrElse IsAskBeforeExitEnabled_Overridable_Function() Then
            ' If the user declines the confirmation, setting Cancel keeps the form open.
            If Conf("هل تريد الخروج و إغلاق الشاشة الحالية؟", False) = False Then
                e.Cancel = True
            End If
        End If
    End Sub

    Private Sub frmitems_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load


        ' Layout is suspended here and resumed at the end, so the height, colour and z-order
        ' changes are applied in a single layout pass.
        Me.SuspendLayout()

        ' The hand cursor appears only when a context menu is attached, matching btnmenu_Click,
        ' which only opens an attached menu.
        With btnmenu
            If IsNothing(.ContextMenuStrip) Then
                .Cursor = Cursors.Default
            Else
                .Cursor = Cursors.Hand
            End If
        End With

        If DisableClear = False Then ClearAll(Me)
        ' Styling runs before data is loaded, and LoadItem runs last, so an override can rely on
        ' the data from Loaddata being present.
        StyleME()
        Loaddata()
        LoadItem()

        ' In the designer the panel keeps its designed height and the form keeps its designed
        ' colour.
        If Me.DesignMode = False Then
            TopPanel_BaseClass.Height = 50
            Me.BackColor = Color.FromArgb(58, 129, 176)
        End If

        ' The panel goes behind the other controls and the title goes in front, so the taller
        ' panel cannot cover the title.
        TopPanel_BaseClass.SendToBack()
        lbltitle.BringToFront()
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub
#End Region

#Region "Virtual funcations"

    Protected Sub HideAllButSaveBtn()
        btnrefresh.Hide()
        btnaddnew.Hide()
        btndelete.Hide()
        btnfind.Hide()
        ' The holder panel is cut off at the save button's right edge.
        BtnHolderPanel.Width = btnsave.Right
    End Sub

    Protected Sub HideAllButAddBtn()
        btnrefresh.Hide()
        btnsave.Hide()
        btndelete.Hide()
        btnfind.Hide()
        ' The add button takes the refresh button's slot before the panel is cut off at the add
        ' button's right edge.
        btnaddnew.Left = btnrefresh.Left
        BtnHolderPanel.Width = btnaddnew.Right
    End Sub

    ''' <summary>
    ''' The hooks below do nothing here, so a button or key does nothing until a derived form
    ''' overrides its hook.
    ''' </summary>
    Protected Overridable Sub FindAdv()

    End Sub

    Protected Overridable Sub ShowHelp()

    End Sub

    Protected Overridable Sub addnew()

    End Sub

    Protected Overridable Sub Deleteitem()

    End Sub

    Protected Overridable Sub LoadItem()

    End Sub

    Protected Overridable Sub Loaddata()

    End Sub

    Protected Overridable Sub StyleME()

    End Sub

    Protected Overridable Sub SaveData()

    End Sub
#End Region

#Region "Shortcut Keys"
    Private Sub ChildBase_KeyUp(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyEventArgs) Handles Me.KeyUp
        ' A key already marked handled by another handler is ignored.
        If e.Handled Then Exit Sub
        Select Case e.KeyData
            Case Keys.F1
                ' Each shortcut first checks that its button is both enabled and visible, so
                ' hiding or disabling a button also turns off its key.
                If (btnaddnew.Enabled And btnaddnew.Visible) = False Then Return
                addnew()
            Case Keys.F2
                If (btnsave.Enabled And btnsave.Visible) = False Then Return
                Try
                    ' F2 goes through the button click, so it follows the same focus-then-SaveData
                    ' path as the mouse, and any exception is reported with a fixed message.
                    btnsave.PerformClick()
                Catch ex As Exception
                    Connerror("Ù‚Ø¨Ù„ Ø§Ù„Ø­ÙØ¸ Ù‚Ù… Ø¨Ø¥Ø¯Ø®Ø§Ù„ Ø§Ù„Ø¨ÙŠØ§Ù†Ø§Øª Ø§Ù„Ù…Ø·Ù„ÙˆØ¨Ø©")
                End Try
            Case Keys.F4
                If (btndelete.Enabled And btndelete.Visible) = False Then Return
                Deleteitem()
            Case Keys.F5
                If (btnrefresh.Enabled And btnrefresh.Visible) = False Then Return
                Loaddata()
        End Select
    End Sub
    ''' <summary>
    ''' The exit button calls this method, so an override can run steps before closing, and
    ''' FormClosing still applies the confirmation.
    ''' </summary>
    Protected Overridable Sub CloseForm()
        Me.Close()
    End Sub
#End Region

#Region "Interface Hack"

    Protected ReadOnly Property RadBtnAddNew() As Telerik.WinControls.UI.RadButton
        Get
            Return btnaddnew
        End Get
    End Property

    Protected ReadOnly Property RadBtnSaveData() As Telerik.WinControls.UI.RadButton
        Get
            Return btnsave
        End Get
    End Property

    Protected ReadOnly Property RadBtnDelete() As Telerik.WinControls.UI.RadButton
        Get
            Return btndelete
        End Get
    End Property

    Protected ReadOnly Property RadBtnFind() As Telerik.WinControls.UI.RadButton
        Get
            Return btnfind
        End Get
    End Property

    Protected ReadOnly Property RadBtnRefresh() As Telerik.WinControls.UI.RadButton
        Get
            Return btnrefresh
        End Get
    End Property

    Protected ReadOnly Property RadBtnExit() As Telerik.WinControls.UI.RadButton
        Get
            Return btnexit
        End Get
    End Property

    Protected ReadOnly Property RadBtnHelp() As Telerik.WinControls.UI.RadButton
        Get
            Return btnhelp
        End Get
    End Property
#End Region

#Region "Buttons Events"

    Private Sub btnaddnew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnaddnew.Click
        addnew()
    End Sub
    Private Sub btndelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndelete.Click
        Deleteitem()
    End Sub
    Private Sub btnrefresh_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnrefresh.Click
        Loaddata()
    End Sub
    Private Sub btnsave_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnsave.Click
        ' Moving focus off the active editor raises its leave and validation events before
        ' SaveData runs.
        btnsave.Focus()
        SaveData()

    End Sub
    Private Sub btnfind_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnfind.Click
        FindAdv()
    End Sub
    Private Sub btnhelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnhelp.Click
        ShowHelp()
    End Sub

    Private Sub btnexit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnexit.Click
        CloseForm()
    End Sub

    Private Sub list1_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If ShowITem Then LoadItem()
    End Sub

    Private Sub btnmenu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnmenu.Click

        Try
            ' The menu opens 10 pixels below the button's top-left corner, and any failure is
            ' logged rather than shown to the user.
            If IsNothing(btnmenu.ContextMenuStrip) = False Then btnmenu.ContextMenuStrip.Show(btnmenu, New Point(0, 10))

        Catch ex As Exception
            LogError(ex.ToString)
        End Try

    End Sub
#End Region

#End Region

    Private Sub RadGridView_ViewCellFormatting(ByVal sender As System.Object, ByVal e As Telerik.WinControls.UI.CellFormattingEventArgs)

        Dim summaryCellElement = TryCast(e.CellElement, Telerik.WinControls.UI.GridSummaryCellElement)

        ' Summary cells in centred columns keep their alignment. Every other summary cell, for
        ' example one under a MiddleRight column, is shown MiddleLeft with right-to-left text.
        If summaryCellElement IsNot Nothing AndAlso summaryCellElement.ColumnInfo.TextAlignment <> ContentAlignment.MiddleCenter Then
            summaryCellElement.TextAlignment = ContentAlignment.MiddleLeft
            summaryCellElement.RightToLeft = True
        End If

    End Sub

    ''' <summary>
    ''' Returns False by default, so the confirmation depends only on the field unless a derived
    ''' form overrides this.
    ''' </summary>
    Protected Overridable Function IsAskBeforeExitEnabled_Overridable_Function() As Boolean
        Return False
    End Function

    ''' <summary>
    ''' Every argument defaults to True, so a call with no arguments shows all seven buttons. Unlike
    ''' the Hide helpers, this only changes visibility and never moves buttons or resizes the holder
    ''' panel.
    ''' </summary>
    Public Sub AdjustMenuButtons_Interface(Optional ByVal ShowAddNew_ As Boolean = True, Optional ByVal ShowSaveData_ As Boolean = True, Optional ByVal ShowSearch_ As Boolean = True, Optional ByVal ShowRefresh_ As Boolean = True, Optional ByVal ShowDelete_ As Boolean = True, Optional ByVal ShowHelp_ As Boolean = True, Optional ByVal ShowExit_ As Boolean = True)
        btnaddnew.Visible = ShowAddNew_
        btnsave.Visible = ShowSaveData_
        btnrefresh.Visible = ShowRefresh_
        btndelete.Visible = ShowDelete_
        btnfind.Visible = ShowSearch_
        btnhelp.Visible = ShowHelp_
        btnexit.Visible = ShowExit_
    End Sub
End Class
