<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmTreeQuickSearch
    Inherits MC_Shared.AddBase

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Tree1 As Telerik.WinControls.UI.RadTreeView
    Friend WithEvents PanelQuickFind As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Private WithEvents BtnCancelFind As Telerik.WinControls.UI.RadButton
    Private WithEvents BtnFind As Telerik.WinControls.UI.RadButton
    Friend WithEvents chkstartswith As System.Windows.Forms.RadioButton
    Friend WithEvents ChkContains As System.Windows.Forms.RadioButton
    Friend WithEvents PanelMainContainer As System.Windows.Forms.Panel
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PanelMainContainer = New System.Windows.Forms.Panel()
        Me.Tree1 = New Telerik.WinControls.UI.RadTreeView()
        Me.PanelQuickFind = New System.Windows.Forms.Panel()
        Me.chkstartswith = New System.Windows.Forms.RadioButton()
        Me.ChkContains = New System.Windows.Forms.RadioButton()
        Me.BtnCancelFind = New Telerik.WinControls.UI.RadButton()
        Me.BtnFind = New Telerik.WinControls.UI.RadButton()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BaseTopPanel.SuspendLayout()
        Me.PanelMainContainer.SuspendLayout()
        CType(Me.Tree1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelQuickFind.SuspendLayout()
        CType(Me.BtnCancelFind, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.BtnFind, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.ForeColor = System.Drawing.Color.Black
        Me.lbltitle.Size = New System.Drawing.Size(608, 43)
        Me.lbltitle.Text = "رجاء الإختيار"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(608, 43)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 454)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(608, 41)
        '
        'PanelMainContainer
        '
        Me.PanelMainContainer.BackColor = System.Drawing.Color.Transparent
        Me.PanelMainContainer.Controls.Add(Me.Tree1)
        Me.PanelMainContainer.Controls.Add(Me.PanelQuickFind)
        Me.PanelMainContainer.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PanelMainContainer.Location = New System.Drawing.Point(0, 43)
        Me.PanelMainContainer.Name = "PanelMainContainer"
        Me.PanelMainContainer.Padding = New System.Windows.Forms.Padding(5)
        Me.PanelMainContainer.Size = New System.Drawing.Size(608, 411)
        Me.PanelMainContainer.TabIndex = 17
        '
        'Tree1
        '
        Me.Tree1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Tree1.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Tree1.Location = New System.Drawing.Point(5, 40)
        Me.Tree1.Name = "Tree1"
        Me.Tree1.ShowLines = True
        Me.Tree1.Size = New System.Drawing.Size(598, 366)
        Me.Tree1.SpacingBetweenNodes = -1
        Me.Tree1.TabIndex = 1
        '
        'PanelQuickFind
        '
        Me.PanelQuickFind.Controls.Add(Me.chkstartswith)
        Me.PanelQuickFind.Controls.Add(Me.ChkContains)
        Me.PanelQuickFind.Controls.Add(Me.BtnCancelFind)
        Me.PanelQuickFind.Controls.Add(Me.BtnFind)
        Me.PanelQuickFind.Controls.Add(Me.txtname)
        Me.PanelQuickFind.Controls.Add(Me.Label1)
        Me.PanelQuickFind.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelQuickFind.Location = New System.Drawing.Point(5, 5)
        Me.PanelQuickFind.Name = "PanelQuickFind"
        Me.PanelQuickFind.Padding = New System.Windows.Forms.Padding(2)
        Me.PanelQuickFind.Size = New System.Drawing.Size(598, 35)
        Me.PanelQuickFind.TabIndex = 0
        '
        'chkstartswith
        '
        Me.chkstartswith.AutoSize = True
        Me.chkstartswith.Location = New System.Drawing.Point(251, 9)
        Me.chkstartswith.Name = "chkstartswith"
        Me.chkstartswith.Size = New System.Drawing.Size(50, 17)
        Me.chkstartswith.TabIndex = 4
        Me.chkstartswith.Text = "يبدأ بـ"
        Me.chkstartswith.UseVisualStyleBackColor = True
        '
        'ChkContains
        '
        Me.ChkContains.AutoSize = True
        Me.ChkContains.Checked = True
        Me.ChkContains.Location = New System.Drawing.Point(328, 9)
        Me.ChkContains.Name = "ChkContains"
        Me.ChkContains.Size = New System.Drawing.Size(79, 17)
        Me.ChkContains.TabIndex = 3
        Me.ChkContains.TabStop = True
        Me.ChkContains.Text = "يحتوى على"
        Me.ChkContains.UseVisualStyleBackColor = True
        '
        'BtnCancelFind
        '
        Me.BtnCancelFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnCancelFind.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnCancelFind.Location = New System.Drawing.Point(3, 3)
        Me.BtnCancelFind.Name = "BtnCancelFind"
        Me.BtnCancelFind.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnCancelFind.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnCancelFind.Size = New System.Drawing.Size(129, 29)
        Me.BtnCancelFind.TabIndex = 2
        Me.BtnCancelFind.Text = "إلغاء البحث الحالى"
        Me.BtnCancelFind.ThemeName = "ControlDefault"
        '
        'BtnFind
        '
        Me.BtnFind.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFind.Font = New System.Drawing.Font("Arial", 11.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.BtnFind.Location = New System.Drawing.Point(138, 3)
        Me.BtnFind.Name = "BtnFind"
        Me.BtnFind.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnFind.RootElement.Padding = New System.Windows.Forms.Padding(0, 3, 0, 0)
        Me.BtnFind.Size = New System.Drawing.Size(81, 29)
        Me.BtnFind.TabIndex = 1
        Me.BtnFind.Text = "بحث"
        Me.BtnFind.ThemeName = "ControlDefault"
        '
        'txtname
        '
        Me.txtname.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtname.Location = New System.Drawing.Point(410, 8)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(111, 21)
        Me.txtname.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label1.Location = New System.Drawing.Point(520, 2)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(76, 31)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "بحث عن"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'FrmTreeQuickSearch
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.WhiteSmoke
        Me.ClientSize = New System.Drawing.Size(608, 495)
        Me.Controls.Add(Me.PanelMainContainer)
        Me.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Name = "FrmTreeQuickSearch"
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.PanelMainContainer, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.PanelMainContainer.ResumeLayout(False)
        CType(Me.Tree1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelQuickFind.ResumeLayout(False)
        Me.PanelQuickFind.PerformLayout()
        CType(Me.BtnCancelFind, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.BtnFind, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
