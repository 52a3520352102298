<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BlankDocBase
    Inherits MCBaseForm

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.TopPanel_BaseClass = New System.Windows.Forms.Panel
        Me.lbltitle = New System.Windows.Forms.Label
        Me.BtnHolderPanel = New System.Windows.Forms.Panel
        Me.btnaddnew = New Telerik.WinControls.UI.RadButton
        Me.btnsave = New Telerik.WinControls.UI.RadButton
        Me.btnfind = New Telerik.WinControls.UI.RadButton
        Me.btnrefresh = New Telerik.WinControls.UI.RadButton
        Me.btndelete = New Telerik.WinControls.UI.RadButton
        Me.btnhelp = New Telerik.WinControls.UI.RadButton
        Me.btnexit = New Telerik.WinControls.UI.RadButton
        Me.btnmenu = New System.Windows.Forms.PictureBox
        Me.components = New System.ComponentModel.Container
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopPanel_BaseClass.SuspendLayout()
        Me.BtnHolderPanel.SuspendLayout()
        CType(Me.btnaddnew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnsave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnfind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnrefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btndelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnhelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TopPanel_BaseClass
        '
        Me.TopPanel_BaseClass.AutoScroll = True
        Me.TopPanel_BaseClass.Controls.Add(Me.lbltitle)
        Me.TopPanel_BaseClass.Controls.Add(Me.BtnHolderPanel)
        Me.TopPanel_BaseClass.Controls.Add(Me.btnmenu)
        Me.TopPanel_BaseClass.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel_BaseClass.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel_BaseClass.Name = "TopPanel_BaseClass"
        Me.TopPanel_BaseClass.Size = New System.Drawing.Size(610, 47)
        Me.TopPanel_BaseClass.TabIndex = 4
        '
        'lbltitle
        '
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbltitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.White
        Me.lbltitle.Location = New System.Drawing.Point(323, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.lbltitle.Size = New System.Drawing.Size(255, 47)
        Me.lbltitle.TabIndex = 0
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'BtnHolderPanel
        '
        Me.BtnHolderPanel.Controls.Add(Me.btnaddnew)
        Me.BtnHolderPanel.Controls.Add(Me.btnsave)
        Me.BtnHolderPanel.Controls.Add(Me.btnfind)
        Me.BtnHolderPanel.Controls.Add(Me.btnrefresh)
        Me.BtnHolderPanel.Controls.Add(Me.btndelete)
        Me.BtnHolderPanel.Controls.Add(Me.btnhelp)
        Me.BtnHolderPanel.Controls.Add(Me.btnexit)
        Me.BtnHolderPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnHolderPanel.Location = New System.Drawing.Point(0, 0)
        Me.BtnHolderPanel.Name = "BtnHolderPanel"
        Me.BtnHolderPanel.Padding = New System.Windows.Forms.Padding(3)
        Me.BtnHolderPanel.Size = New System.Drawing.Size(323, 47)
        Me.BtnHolderPanel.TabIndex = 13
        '
        'btnaddnew
        '
        Me.btnaddnew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnaddnew.Image = My.Resources.Resources.add
        Me.btnaddnew.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnaddnew.Location = New System.Drawing.Point(267, 3)
        Me.btnaddnew.Name = "btnaddnew"
        Me.btnaddnew.Size = New System.Drawing.Size(44, 41)
        Me.btnaddnew.TabIndex = 15
        Me.btnaddnew.TabStop = False
        '
        'btnsave
        '
        Me.btnsave.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnsave.Image = My.Resources.Resources.save
        Me.btnsave.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnsave.Location = New System.Drawing.Point(223, 3)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(44, 41)
        Me.btnsave.TabIndex = 16
        Me.btnsave.TabStop = False
        '
        'btnfind
        '
        Me.btnfind.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnfind.Image = My.Resources.Resources.search
        Me.btnfind.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnfind.Location = New System.Drawing.Point(179, 3)
        Me.btnfind.Name = "btnfind"
        Me.btnfind.Size = New System.Drawing.Size(44, 41)
        Me.btnfind.TabIndex = 21
        Me.btnfind.TabStop = False
        '
        'btnrefresh
        '
        Me.btnrefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnrefresh.Image = My.Resources.Resources.refresh
        Me.btnrefresh.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnrefresh.Location = New System.Drawing.Point(135, 3)
        Me.btnrefresh.Name = "btnrefresh"
        Me.btnrefresh.Padding = New System.Windows.Forms.Padding(5)
        Me.btnrefresh.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnrefresh.Size = New System.Drawing.Size(44, 41)
        Me.btnrefresh.TabIndex = 18
        Me.btnrefresh.TabStop = False
        '
        'btndelete
        '
        Me.btndelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btndelete.Image = My.Resources.Resources.delete
        Me.btndelete.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btndelete.Location = New System.Drawing.Point(91, 3)
        Me.btndelete.Name = "btndelete"
        Me.btndelete.Size = New System.Drawing.Size(44, 41)
        Me.btndelete.TabIndex = 17
        Me.btndelete.TabStop = False
        '
        'btnhelp
        '
        Me.btnhelp.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnhelp.Image = My.Resources.Resources.help
        Me.btnhelp.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnhelp.Location = New System.Drawing.Point(47, 3)
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Padding = New System.Windows.Forms.Padding(5)
        Me.btnhelp.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnhelp.Size = New System.Drawing.Size(44, 41)
        Me.btnhelp.TabIndex = 19
        Me.btnhelp.TabStop = False
        '
        'btnexit
        '
        Me.btnexit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnexit.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnexit.Image = My.Resources.Resources._exit
        Me.btnexit.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnexit.Location = New System.Drawing.Point(3, 3)
        Me.btnexit.Name = "btnexit"
        Me.btnexit.Padding = New System.Windows.Forms.Padding(5)
        Me.btnexit.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnexit.Size = New System.Drawing.Size(44, 41)
        Me.btnexit.TabIndex = 20
        Me.btnexit.TabStop = False
        '
        'btnmenu
        '
        Me.btnmenu.BackgroundImage = My.Resources.Resources.Menu_Left_Arrow
        Me.btnmenu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnmenu.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnmenu.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnmenu.Location = New System.Drawing.Point(578, 0)
        Me.btnmenu.Name = "btnmenu"
        Me.btnmenu.Size = New System.Drawing.Size(32, 47)
        Me.btnmenu.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnmenu.TabIndex = 16
        Me.btnmenu.TabStop = False
        Me.btnmenu.Visible = False
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'BlankDocBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.CancelButton = Me.btnexit
        Me.ClientSize = New System.Drawing.Size(610, 230)
        Me.Controls.Add(Me.TopPanel_BaseClass)
        Me.ForeColor = System.Drawing.Color.White
        Me.KeyPreview = True
        Me.Name = "BlankDocBase"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TopPanel_BaseClass.ResumeLayout(False)
        Me.TopPanel_BaseClass.PerformLayout()
        Me.BtnHolderPanel.ResumeLayout(False)
        CType(Me.btnaddnew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnsave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnfind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnrefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btndelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnhelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TopPanel_BaseClass As System.Windows.Forms.Panel
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents BtnHolderPanel As System.Windows.Forms.Panel
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Protected Friend WithEvents btnmenu As System.Windows.Forms.PictureBox
    Friend WithEvents btnaddnew As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnsave As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnfind As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnrefresh As Telerik.WinControls.UI.RadButton
    Friend WithEvents btndelete As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnhelp As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnexit As Telerik.WinControls.UI.RadButton
End Class
