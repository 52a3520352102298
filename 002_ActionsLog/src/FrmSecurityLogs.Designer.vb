<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSecurityLogs
    Inherits System.Windows.Forms.Form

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
    ' Laid out right to left, for the design language Initilization.DefaultLang (Arabic), with the
    ' English texts; buildCode puts the Arabic texts on, and Mirror turns the layout round for
    ' English.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.toppanel = New Telerik.WinControls.UI.RadPanel()
        Me.Panelx = New System.Windows.Forms.Panel()
        Me.lblTitle = New System.Windows.Forms.Label()
        Me.BtnHolderPanel = New System.Windows.Forms.Panel()
        Me.btnSave = New System.Windows.Forms.PictureBox()
        Me.btnexit = New System.Windows.Forms.PictureBox()
        Me.PanelSearch = New Telerik.WinControls.UI.RadPanel()
        Me.lblFilter = New Telerik.WinControls.UI.RadButton()
        Me.lblActionType = New System.Windows.Forms.Label()
        Me.txtActionType = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.lblUser = New System.Windows.Forms.Label()
        Me.txtUser = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.btnSearch = New Telerik.WinControls.UI.RadButton()
        Me.lblFrom = New System.Windows.Forms.Label()
        Me.txtFrom = New System.Windows.Forms.DateTimePicker()
        Me.lblTo = New System.Windows.Forms.Label()
        Me.txtTo = New System.Windows.Forms.DateTimePicker()
        Me.lblDesc = New System.Windows.Forms.Label()
        Me.txtDesc = New System.Windows.Forms.TextBox()
        Me.LblMaxResultsCount = New System.Windows.Forms.Label()
        Me.txtMaxResultsCount = New SoftexEngine.SoftexCTLS2.LongX()
        Me.ChkAdvancedSearch = New Telerik.WinControls.UI.RadCheckBox()
        Me.GRD = New Telerik.WinControls.UI.RadGridView()
        Me.Strip1 = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuViewDetails = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuViewData = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.toppanel.SuspendLayout()
        Me.Panelx.SuspendLayout()
        Me.BtnHolderPanel.SuspendLayout()
        CType(Me.btnSave, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PanelSearch.SuspendLayout()
        CType(Me.GRD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GRD.MasterTemplate, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Strip1.SuspendLayout()
        Me.SuspendLayout()
        '
        'toppanel
        '
        Me.toppanel.Controls.Add(Me.Panelx)
        Me.toppanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.toppanel.Location = New System.Drawing.Point(0, 0)
        Me.toppanel.Name = "toppanel"
        Me.toppanel.Size = New System.Drawing.Size(920, 52)
        Me.toppanel.TabIndex = 0
        '
        'Panelx
        '
        Me.Panelx.Controls.Add(Me.lblTitle)
        Me.Panelx.Controls.Add(Me.BtnHolderPanel)
        Me.Panelx.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panelx.Location = New System.Drawing.Point(0, 0)
        Me.Panelx.Name = "Panelx"
        Me.Panelx.Size = New System.Drawing.Size(920, 52)
        Me.Panelx.TabIndex = 0
        '
        'lblTitle
        '
        Me.lblTitle.BackColor = System.Drawing.Color.Transparent
        Me.lblTitle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTitle.Font = New System.Drawing.Font("Tahoma", 12.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblTitle.ForeColor = System.Drawing.Color.Black
        Me.lblTitle.Location = New System.Drawing.Point(100, 0)
        Me.lblTitle.Name = "lblTitle"
        Me.lblTitle.Size = New System.Drawing.Size(820, 52)
        Me.lblTitle.TabIndex = 0
        Me.lblTitle.Text = "Events Log"
        Me.lblTitle.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'BtnHolderPanel
        '
        Me.BtnHolderPanel.BackColor = System.Drawing.Color.Transparent
        Me.BtnHolderPanel.Controls.Add(Me.btnSave)
        Me.BtnHolderPanel.Controls.Add(Me.btnexit)
        Me.BtnHolderPanel.Dock = System.Windows.Forms.DockStyle.Left
        Me.BtnHolderPanel.Location = New System.Drawing.Point(0, 0)
        Me.BtnHolderPanel.Name = "BtnHolderPanel"
        Me.BtnHolderPanel.Size = New System.Drawing.Size(100, 52)
        Me.BtnHolderPanel.TabIndex = 1
        '
        'btnSave
        '
        Me.btnSave.BackColor = System.Drawing.Color.Transparent
        Me.btnSave.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnSave.Image = Global.ActionsLog.My.Resources.Resources.save
        Me.btnSave.Location = New System.Drawing.Point(52, 6)
        Me.btnSave.Name = "btnSave"
        Me.btnSave.Size = New System.Drawing.Size(40, 40)
        Me.btnSave.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnSave.TabIndex = 1
        Me.btnSave.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnSave, "Save Data = F2")
        '
        'btnexit
        '
        Me.btnexit.BackColor = System.Drawing.Color.Transparent
        Me.btnexit.Cursor = System.Windows.Forms.Cursors.Hand
        Me.btnexit.Image = Global.ActionsLog.My.Resources.Resources._exit
        Me.btnexit.Location = New System.Drawing.Point(6, 6)
        Me.btnexit.Name = "btnexit"
        Me.btnexit.Size = New System.Drawing.Size(40, 40)
        Me.btnexit.SizeMode = System.Windows.Forms.PictureBoxSizeMode.CenterImage
        Me.btnexit.TabIndex = 0
        Me.btnexit.TabStop = False
        Me.ToolTip1.SetToolTip(Me.btnexit, "Exit = ESC")
        '
        'PanelSearch
        '
        Me.PanelSearch.Controls.Add(Me.ChkAdvancedSearch)
        Me.PanelSearch.Controls.Add(Me.txtMaxResultsCount)
        Me.PanelSearch.Controls.Add(Me.LblMaxResultsCount)
        Me.PanelSearch.Controls.Add(Me.txtDesc)
        Me.PanelSearch.Controls.Add(Me.lblDesc)
        Me.PanelSearch.Controls.Add(Me.txtTo)
        Me.PanelSearch.Controls.Add(Me.lblTo)
        Me.PanelSearch.Controls.Add(Me.txtFrom)
        Me.PanelSearch.Controls.Add(Me.lblFrom)
        Me.PanelSearch.Controls.Add(Me.btnSearch)
        Me.PanelSearch.Controls.Add(Me.txtUser)
        Me.PanelSearch.Controls.Add(Me.lblUser)
        Me.PanelSearch.Controls.Add(Me.txtActionType)
        Me.PanelSearch.Controls.Add(Me.lblActionType)
        Me.PanelSearch.Controls.Add(Me.lblFilter)
        Me.PanelSearch.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelSearch.Location = New System.Drawing.Point(0, 52)
        Me.PanelSearch.Name = "PanelSearch"
        Me.PanelSearch.Size = New System.Drawing.Size(920, 134)
        Me.PanelSearch.TabIndex = 1
        '
        'lblFilter
        '
        Me.lblFilter.Dock = System.Windows.Forms.DockStyle.Top
        Me.lblFilter.Image = Global.ActionsLog.My.Resources.Resources.up3
        Me.lblFilter.ImageAlignment = System.Drawing.ContentAlignment.MiddleRight
        Me.lblFilter.Location = New System.Drawing.Point(0, 0)
        Me.lblFilter.Name = "lblFilter"
        Me.lblFilter.Size = New System.Drawing.Size(920, 25)
        Me.lblFilter.TabIndex = 0
        Me.lblFilter.TabStop = False
        Me.lblFilter.Text = "Search Options"
        '
        'lblActionType
        '
        Me.lblActionType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblActionType.Location = New System.Drawing.Point(810, 36)
        Me.lblActionType.Name = "lblActionType"
        Me.lblActionType.Size = New System.Drawing.Size(100, 22)
        Me.lblActionType.TabIndex = 1
        Me.lblActionType.Text = "Action Type"
        Me.lblActionType.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtActionType
        '
        Me.txtActionType.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtActionType.Location = New System.Drawing.Point(570, 36)
        Me.txtActionType.Name = "txtActionType"
        Me.txtActionType.Size = New System.Drawing.Size(230, 22)
        Me.txtActionType.TabIndex = 2
        '
        'lblUser
        '
        Me.lblUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblUser.Location = New System.Drawing.Point(460, 36)
        Me.lblUser.Name = "lblUser"
        Me.lblUser.Size = New System.Drawing.Size(100, 22)
        Me.lblUser.TabIndex = 3
        Me.lblUser.Text = "User Name"
        Me.lblUser.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtUser
        '
        Me.txtUser.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtUser.Location = New System.Drawing.Point(220, 36)
        Me.txtUser.Name = "txtUser"
        Me.txtUser.Size = New System.Drawing.Size(230, 22)
        Me.txtUser.TabIndex = 4
        '
        'btnSearch
        '
        Me.btnSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnSearch.Location = New System.Drawing.Point(20, 36)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(180, 54)
        Me.btnSearch.TabIndex = 11
        Me.btnSearch.Text = "Search"
        '
        'lblFrom
        '
        Me.lblFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblFrom.Location = New System.Drawing.Point(810, 68)
        Me.lblFrom.Name = "lblFrom"
        Me.lblFrom.Size = New System.Drawing.Size(100, 22)
        Me.lblFrom.TabIndex = 5
        Me.lblFrom.Text = "From"
        Me.lblFrom.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtFrom
        '
        Me.txtFrom.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtFrom.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtFrom.Location = New System.Drawing.Point(570, 68)
        Me.txtFrom.Name = "txtFrom"
        Me.txtFrom.Size = New System.Drawing.Size(230, 22)
        Me.txtFrom.TabIndex = 6
        '
        'lblTo
        '
        Me.lblTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblTo.Location = New System.Drawing.Point(460, 68)
        Me.lblTo.Name = "lblTo"
        Me.lblTo.Size = New System.Drawing.Size(100, 22)
        Me.lblTo.TabIndex = 7
        Me.lblTo.Text = "To"
        Me.lblTo.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtTo
        '
        Me.txtTo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtTo.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.txtTo.Location = New System.Drawing.Point(220, 68)
        Me.txtTo.Name = "txtTo"
        Me.txtTo.Size = New System.Drawing.Size(230, 22)
        Me.txtTo.TabIndex = 8
        '
        'lblDesc
        '
        Me.lblDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblDesc.Location = New System.Drawing.Point(810, 100)
        Me.lblDesc.Name = "lblDesc"
        Me.lblDesc.Size = New System.Drawing.Size(100, 22)
        Me.lblDesc.TabIndex = 9
        Me.lblDesc.Text = "Description"
        Me.lblDesc.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtDesc
        '
        Me.txtDesc.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtDesc.Location = New System.Drawing.Point(570, 100)
        Me.txtDesc.Name = "txtDesc"
        Me.txtDesc.Size = New System.Drawing.Size(230, 22)
        Me.txtDesc.TabIndex = 10
        '
        'LblMaxResultsCount
        '
        Me.LblMaxResultsCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblMaxResultsCount.Location = New System.Drawing.Point(460, 100)
        Me.LblMaxResultsCount.Name = "LblMaxResultsCount"
        Me.LblMaxResultsCount.Size = New System.Drawing.Size(100, 22)
        Me.LblMaxResultsCount.TabIndex = 12
        Me.LblMaxResultsCount.Text = "Max. Results"
        Me.LblMaxResultsCount.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'txtMaxResultsCount
        '
        Me.txtMaxResultsCount.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtMaxResultsCount.Location = New System.Drawing.Point(350, 100)
        Me.txtMaxResultsCount.Name = "txtMaxResultsCount"
        Me.txtMaxResultsCount.Size = New System.Drawing.Size(100, 22)
        Me.txtMaxResultsCount.TabIndex = 13
        Me.txtMaxResultsCount.Text = "100"
        '
        'ChkAdvancedSearch
        '
        Me.ChkAdvancedSearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkAdvancedSearch.Location = New System.Drawing.Point(20, 100)
        Me.ChkAdvancedSearch.Name = "ChkAdvancedSearch"
        Me.ChkAdvancedSearch.Size = New System.Drawing.Size(180, 22)
        Me.ChkAdvancedSearch.TabIndex = 14
        Me.ChkAdvancedSearch.Text = "Advanced Search"
        '
        'GRD
        '
        Me.GRD.BackColor = System.Drawing.Color.FromArgb(CType(CType(191, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.GRD.Cursor = System.Windows.Forms.Cursors.Default
        Me.GRD.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRD.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.GRD.ForeColor = System.Drawing.Color.Black
        Me.GRD.Location = New System.Drawing.Point(0, 186)
        Me.GRD.MasterTemplate.AllowAddNewRow = False
        Me.GRD.MasterTemplate.AllowDragToGroup = False
        Me.GRD.Name = "GRD"
        Me.GRD.ReadOnly = True
        Me.GRD.ShowGroupPanel = False
        Me.GRD.Size = New System.Drawing.Size(920, 414)
        Me.GRD.TabIndex = 2
        Me.GRD.Text = "RadGridView1"
        '
        'Strip1
        '
        Me.Strip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuViewDetails, Me.MenuViewData})
        Me.Strip1.Name = "Strip1"
        Me.Strip1.Size = New System.Drawing.Size(180, 48)
        '
        'MenuViewDetails
        '
        Me.MenuViewDetails.Name = "MenuViewDetails"
        Me.MenuViewDetails.Size = New System.Drawing.Size(179, 22)
        Me.MenuViewDetails.Text = "View Details"
        '
        'MenuViewData
        '
        Me.MenuViewData.Name = "MenuViewData"
        Me.MenuViewData.Size = New System.Drawing.Size(179, 22)
        Me.MenuViewData.Text = "View Raw Data"
        '
        'FrmSecurityLogs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(920, 600)
        Me.Controls.Add(Me.GRD)
        Me.Controls.Add(Me.PanelSearch)
        Me.Controls.Add(Me.toppanel)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "FrmSecurityLogs"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Events Log"
        Me.toppanel.ResumeLayout(False)
        Me.Panelx.ResumeLayout(False)
        Me.BtnHolderPanel.ResumeLayout(False)
        CType(Me.btnSave, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.btnexit, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PanelSearch.ResumeLayout(False)
        Me.PanelSearch.PerformLayout()
        CType(Me.GRD.MasterTemplate, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GRD, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Strip1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents lblTitle As System.Windows.Forms.Label
    Friend WithEvents lblTo As System.Windows.Forms.Label
    Friend WithEvents btnSearch As Telerik.WinControls.UI.RadButton
    Friend WithEvents lblFrom As System.Windows.Forms.Label
    Friend WithEvents txtDesc As System.Windows.Forms.TextBox
    Friend WithEvents Strip1 As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents MenuViewDetails As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MenuViewData As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GRD As Telerik.WinControls.UI.RadGridView
    Friend WithEvents txtUser As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtActionType As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents lblDesc As System.Windows.Forms.Label
    Friend WithEvents txtFrom As System.Windows.Forms.DateTimePicker
    Friend WithEvents txtTo As System.Windows.Forms.DateTimePicker
    Friend WithEvents btnSave As System.Windows.Forms.PictureBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents Panelx As System.Windows.Forms.Panel
    Friend WithEvents btnexit As System.Windows.Forms.PictureBox
    Friend WithEvents BtnHolderPanel As System.Windows.Forms.Panel
    Friend WithEvents PanelSearch As Telerik.WinControls.UI.RadPanel
    Friend WithEvents lblUser As System.Windows.Forms.Label
    Friend WithEvents lblActionType As System.Windows.Forms.Label
    Friend WithEvents lblFilter As Telerik.WinControls.UI.RadButton
    Friend WithEvents toppanel As Telerik.WinControls.UI.RadPanel
    Friend WithEvents ChkAdvancedSearch As Telerik.WinControls.UI.RadCheckBox
    Friend WithEvents txtMaxResultsCount As SoftexEngine.SoftexCTLS2.LongX
    Friend WithEvents LblMaxResultsCount As System.Windows.Forms.Label
End Class
