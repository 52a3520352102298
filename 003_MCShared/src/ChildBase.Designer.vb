<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChildBase
    Inherits MC_Shared.MCBaseForm
    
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
        Me.components = New System.ComponentModel.Container()
        Me.TopPanel_ChildBase = New System.Windows.Forms.Panel()
        Me.lbltitle = New System.Windows.Forms.Label()
        Me.BtnHolderPanel = New System.Windows.Forms.Panel()
        Me.btnaddnew = New Telerik.WinControls.UI.RadButton()
        Me.btnsave = New Telerik.WinControls.UI.RadButton()
        Me.btnfind = New Telerik.WinControls.UI.RadButton()
        Me.btnrefresh = New Telerik.WinControls.UI.RadButton()
        Me.btndelete = New Telerik.WinControls.UI.RadButton()
        Me.btnhelp = New Telerik.WinControls.UI.RadButton()
        Me.btnexit = New Telerik.WinControls.UI.RadButton()
        Me.btnmenu = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.list1 = New SoftexEngine.SoftexCTLS2.ListX2()
        Me.Splitter1 = New System.Windows.Forms.Splitter()
        Me.tab1 = New System.Windows.Forms.TabControl()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TopPanel_ChildBase.SuspendLayout()
        Me.BtnHolderPanel.SuspendLayout()
        CType(Me.btnaddnew, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnsave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnfind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnrefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btndelete, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnhelp, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TopPanel_ChildBase
        '
        Me.TopPanel_ChildBase.AutoScroll = True
        Me.TopPanel_ChildBase.BackColor = System.Drawing.Color.SteelBlue
        Me.TopPanel_ChildBase.Controls.Add(Me.lbltitle)
        Me.TopPanel_ChildBase.Controls.Add(Me.BtnHolderPanel)
        Me.TopPanel_ChildBase.Controls.Add(Me.btnmenu)
        Me.TopPanel_ChildBase.Dock = System.Windows.Forms.DockStyle.Top
        Me.TopPanel_ChildBase.Location = New System.Drawing.Point(0, 0)
        Me.TopPanel_ChildBase.Name = "TopPanel_ChildBase"
        Me.TopPanel_ChildBase.Size = New System.Drawing.Size(724, 48)
        Me.TopPanel_ChildBase.TabIndex = 5
        '
        'lbltitle
        '
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbltitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.White
        Me.lbltitle.Location = New System.Drawing.Point(366, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.Padding = New System.Windows.Forms.Padding(0, 0, 5, 0)
        Me.lbltitle.Size = New System.Drawing.Size(326, 48)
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
        Me.BtnHolderPanel.Padding = New System.Windows.Forms.Padding(4)
        Me.BtnHolderPanel.Size = New System.Drawing.Size(366, 48)
        Me.BtnHolderPanel.TabIndex = 13
        '
        'btnaddnew
        '
        Me.btnaddnew.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnaddnew.Image = My.Resources.Resources.add
        Me.btnaddnew.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnaddnew.Location = New System.Drawing.Point(268, 4)
        Me.btnaddnew.Name = "btnaddnew"
        Me.btnaddnew.Size = New System.Drawing.Size(44, 40)
        Me.btnaddnew.TabIndex = 6
        Me.btnaddnew.TabStop = False
        '
        'btnsave
        '
        Me.btnsave.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnsave.Image = My.Resources.Resources.save
        Me.btnsave.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnsave.Location = New System.Drawing.Point(224, 4)
        Me.btnsave.Name = "btnsave"
        Me.btnsave.Size = New System.Drawing.Size(44, 40)
        Me.btnsave.TabIndex = 7
        Me.btnsave.TabStop = False
        '
        'btnfind
        '
        Me.btnfind.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnfind.Image = My.Resources.Resources.search
        Me.btnfind.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnfind.Location = New System.Drawing.Point(180, 4)
        Me.btnfind.Name = "btnfind"
        Me.btnfind.Size = New System.Drawing.Size(44, 40)
        Me.btnfind.TabIndex = 13
        Me.btnfind.TabStop = False
        '
        'btnrefresh
        '
        Me.btnrefresh.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnrefresh.Image = My.Resources.Resources.refresh
        Me.btnrefresh.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnrefresh.Location = New System.Drawing.Point(136, 4)
        Me.btnrefresh.Name = "btnrefresh"
        Me.btnrefresh.Padding = New System.Windows.Forms.Padding(5)
        Me.btnrefresh.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnrefresh.Size = New System.Drawing.Size(44, 40)
        Me.btnrefresh.TabIndex = 10
        Me.btnrefresh.TabStop = False
        '
        'btndelete
        '
        Me.btndelete.Dock = System.Windows.Forms.DockStyle.Left
        Me.btndelete.Image = My.Resources.Resources.delete
        Me.btndelete.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btndelete.Location = New System.Drawing.Point(92, 4)
        Me.btndelete.Name = "btndelete"
        Me.btndelete.Size = New System.Drawing.Size(44, 40)
        Me.btndelete.TabIndex = 9
        Me.btndelete.TabStop = False
        '
        'btnhelp
        '
        Me.btnhelp.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnhelp.Image = My.Resources.Resources.help
        Me.btnhelp.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnhelp.Location = New System.Drawing.Point(48, 4)
        Me.btnhelp.Name = "btnhelp"
        Me.btnhelp.Padding = New System.Windows.Forms.Padding(5)
        Me.btnhelp.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnhelp.Size = New System.Drawing.Size(44, 40)
        Me.btnhelp.TabIndex = 11
        Me.btnhelp.TabStop = False
        '
        'btnexit
        '
        Me.btnexit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnexit.Dock = System.Windows.Forms.DockStyle.Left
        Me.btnexit.Image = My.Resources.Resources._exit
        Me.btnexit.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.btnexit.Location = New System.Drawing.Point(4, 4)
        Me.btnexit.Name = "btnexit"
        Me.btnexit.Padding = New System.Windows.Forms.Padding(5)
        Me.btnexit.RootElement.Padding = New System.Windows.Forms.Padding(5)
        Me.btnexit.Size = New System.Drawing.Size(44, 40)
        Me.btnexit.TabIndex = 12
        Me.btnexit.TabStop = False
        '
        'btnmenu
        '
        Me.btnmenu.BackgroundImage = My.Resources.Resources.Menu_Left_Arrow
        Me.btnmenu.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Center
        Me.btnmenu.Cursor = System.Windows.Forms.Cursors.Default
        Me.btnmenu.Dock = System.Windows.Forms.DockStyle.Right
        Me.btnmenu.Location = New System.Drawing.Point(692, 0)
        Me.btnmenu.Name = "btnmenu"
        Me.btnmenu.Size = New System.Drawing.Size(32, 48)
        Me.btnmenu.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.btnmenu.TabIndex = 16
        Me.btnmenu.TabStop = False
        Me.btnmenu.Visible = False
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.Transparent
        Me.Panel1.Controls.Add(Me.list1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(524, 48)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Padding = New System.Windows.Forms.Padding(2)
        Me.Panel1.Size = New System.Drawing.Size(200, 257)
        Me.Panel1.TabIndex = 8
        '
        'list1
        '
        Me.list1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.list1.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.list1.IntegralHeight = False
        Me.list1.ItemHeight = 20
        Me.list1.Location = New System.Drawing.Point(2, 2)
        Me.list1.Name = "list1"
        Me.list1.Size = New System.Drawing.Size(196, 253)
        Me.list1.TabIndex = 0
        Me.list1.Tag = "dontsave"
        '
        'Splitter1
        '
        Me.Splitter1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Splitter1.Location = New System.Drawing.Point(511, 48)
        Me.Splitter1.Name = "Splitter1"
        Me.Splitter1.Size = New System.Drawing.Size(13, 257)
        Me.Splitter1.TabIndex = 9
        Me.Splitter1.TabStop = False
        '
        'tab1
        '
        Me.tab1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tab1.Location = New System.Drawing.Point(0, 48)
        Me.tab1.Name = "tab1"
        Me.tab1.RightToLeftLayout = True
        Me.tab1.SelectedIndex = 0
        Me.tab1.Size = New System.Drawing.Size(511, 257)
        Me.tab1.TabIndex = 10
        Me.tab1.Visible = False
        '
        'ChildBase
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.CancelButton = Me.btnexit
        Me.ClientSize = New System.Drawing.Size(724, 305)
        Me.Controls.Add(Me.tab1)
        Me.Controls.Add(Me.Splitter1)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.TopPanel_ChildBase)
        Me.KeyPreview = True
        Me.Name = "ChildBase"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TopPanel_ChildBase.ResumeLayout(False)
        Me.TopPanel_ChildBase.PerformLayout()
        Me.BtnHolderPanel.ResumeLayout(False)
        CType(Me.btnaddnew, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnsave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnfind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnrefresh, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btndelete, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnhelp, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnmenu, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents TopPanel_ChildBase As System.Windows.Forms.Panel
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Friend WithEvents BtnHolderPanel As System.Windows.Forms.Panel
    Protected Friend WithEvents btnmenu As System.Windows.Forms.PictureBox
    Friend WithEvents btnaddnew As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnsave As Telerik.WinControls.UI.RadButton
    Friend WithEvents btndelete As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnrefresh As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnexit As Telerik.WinControls.UI.RadButton
    Friend WithEvents btnhelp As Telerik.WinControls.UI.RadButton
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Splitter1 As System.Windows.Forms.Splitter
    Friend WithEvents btnfind As Telerik.WinControls.UI.RadButton
    Public WithEvents tab1 As System.Windows.Forms.TabControl
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Protected Friend WithEvents list1 As SoftexEngine.SoftexCTLS2.ListX2
End Class
