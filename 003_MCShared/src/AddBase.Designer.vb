<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddBase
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
        Me.components = New System.ComponentModel.Container
        Me.BaseTopPanel = New System.Windows.Forms.Panel
        Me.lbltitle = New System.Windows.Forms.Label
        Me.BaseBottomPanel = New System.Windows.Forms.Panel
        Me.BtnSave = New Telerik.WinControls.UI.RadButton
        Me.BtnExit = New Telerik.WinControls.UI.RadButton
        Me.PanelHelp = New System.Windows.Forms.Panel
        Me.LinkHelp = New System.Windows.Forms.LinkLabel
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.BaseTopPanel.SuspendLayout()
        Me.BaseBottomPanel.SuspendLayout()
        CType(Me.BtnSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnExit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelHelp.SuspendLayout()
        Me.SuspendLayout()
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.AutoScroll = True
        Me.BaseTopPanel.BackColor = System.Drawing.Color.MidnightBlue
        Me.BaseTopPanel.Controls.Add(Me.lbltitle)
        Me.BaseTopPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.BaseTopPanel.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.BaseTopPanel.Location = New System.Drawing.Point(0, 0)
        Me.BaseTopPanel.Name = "BaseTopPanel"
        Me.BaseTopPanel.Size = New System.Drawing.Size(612, 55)
        Me.BaseTopPanel.TabIndex = 5
        '
        'lbltitle
        '
        Me.lbltitle.Cursor = System.Windows.Forms.Cursors.Hand
        Me.lbltitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lbltitle.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltitle.ForeColor = System.Drawing.Color.White
        Me.lbltitle.Location = New System.Drawing.Point(0, 0)
        Me.lbltitle.Name = "lbltitle"
        Me.lbltitle.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lbltitle.Size = New System.Drawing.Size(612, 55)
        Me.lbltitle.TabIndex = 0
        Me.lbltitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Controls.Add(Me.BtnSave)
        Me.BaseBottomPanel.Controls.Add(Me.BtnExit)
        Me.BaseBottomPanel.Controls.Add(Me.PanelHelp)
        Me.BaseBottomPanel.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 327)
        Me.BaseBottomPanel.Name = "BaseBottomPanel"
        Me.BaseBottomPanel.Size = New System.Drawing.Size(612, 41)
        Me.BaseBottomPanel.TabIndex = 17
        '
        'BtnSave
        '
        Me.BtnSave.Image = Global.MC_Shared.My.Resources.Resources.SmallCheckMark_Icon
        Me.BtnSave.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.BtnSave.Location = New System.Drawing.Point(84, 4)
        Me.BtnSave.Name = "BtnSave"
        Me.BtnSave.Size = New System.Drawing.Size(108, 34)
        Me.BtnSave.TabIndex = 100
        '
        'BtnExit
        '
        Me.BtnExit.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BtnExit.Image = Global.MC_Shared.My.Resources.Resources.SmallDelete
        Me.BtnExit.ImageAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.BtnExit.Location = New System.Drawing.Point(5, 4)
        Me.BtnExit.Name = "BtnExit"
        Me.BtnExit.Size = New System.Drawing.Size(73, 34)
        Me.BtnExit.TabIndex = 101
        '
        'PanelHelp
        '
        Me.PanelHelp.Controls.Add(Me.LinkHelp)
        Me.PanelHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.PanelHelp.Location = New System.Drawing.Point(551, 0)
        Me.PanelHelp.Name = "PanelHelp"
        Me.PanelHelp.Size = New System.Drawing.Size(61, 41)
        Me.PanelHelp.TabIndex = 103
        '
        'LinkHelp
        '
        Me.LinkHelp.Dock = System.Windows.Forms.DockStyle.Right
        Me.LinkHelp.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LinkHelp.LinkColor = System.Drawing.Color.WhiteSmoke
        Me.LinkHelp.Location = New System.Drawing.Point(0, 0)
        Me.LinkHelp.Name = "LinkHelp"
        Me.LinkHelp.Size = New System.Drawing.Size(61, 41)
        Me.LinkHelp.TabIndex = 0
        Me.LinkHelp.TabStop = True
        Me.LinkHelp.Text = "مساعدة"
        Me.LinkHelp.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'ToolTip1
        '
        Me.ToolTip1.IsBalloon = True
        '
        'AddBase
        '
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Inherit
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.CancelButton = Me.BtnExit
        Me.ClientSize = New System.Drawing.Size(612, 368)
        Me.ControlBox = False
        Me.Controls.Add(Me.BaseBottomPanel)
        Me.Controls.Add(Me.BaseTopPanel)
        Me.ForeColor = System.Drawing.Color.White
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.KeyPreview = True
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AddBase"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.ShowInTaskbar = False
        Me.BaseTopPanel.ResumeLayout(False)
        Me.BaseBottomPanel.ResumeLayout(False)
        CType(Me.BtnSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnExit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelHelp.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents BaseTopPanel As System.Windows.Forms.Panel
    Public WithEvents lbltitle As System.Windows.Forms.Label
    Public WithEvents BaseBottomPanel As System.Windows.Forms.Panel
    Friend WithEvents BtnExit As Telerik.WinControls.UI.RadButton
    Friend WithEvents PanelHelp As System.Windows.Forms.Panel
    Friend WithEvents LinkHelp As System.Windows.Forms.LinkLabel
    Public WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents BtnSave As Telerik.WinControls.UI.RadButton
End Class
