<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmFindItem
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

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmFindItem))
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.chkcontains = New System.Windows.Forms.RadioButton()
        Me.chkstartswith = New System.Windows.Forms.RadioButton()
        Me.FastSearchMenu = New System.Windows.Forms.ToolStrip()
        Me.ToolStripDropDownButton1 = New System.Windows.Forms.ToolStripDropDownButton()
        Me.Fastsuppliersearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem3 = New System.Windows.Forms.ToolStripSeparator()
        Me.maingroupfastsearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.subgroufastsearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.groups3fastsearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.btnshortcut = New System.Windows.Forms.Button()
        Me.txtpartno = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.chkshowall = New System.Windows.Forms.RadioButton()
        Me.chkshowfinal = New System.Windows.Forms.RadioButton()
        Me.chkshowraw = New System.Windows.Forms.RadioButton()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnfind = New System.Windows.Forms.Button()
        Me.PanelTree = New System.Windows.Forms.Panel()
        Me.list1 = New System.Windows.Forms.TreeView()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.data1 = New System.Windows.Forms.DataGridView()
        Me.BaseTopPanel.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.FastSearchMenu.SuspendLayout()
        Me.PanelTree.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.data1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(778, 39)
        Me.lbltitle.Text = "البحث عن صنف محدد"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(778, 39)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 631)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(778, 42)
        '
        'Panel2
        '
        Me.Panel2.BackColor = System.Drawing.Color.Transparent
        Me.Panel2.Controls.Add(Me.GroupBox1)
        Me.Panel2.Controls.Add(Me.FastSearchMenu)
        Me.Panel2.Controls.Add(Me.btnshortcut)
        Me.Panel2.Controls.Add(Me.txtpartno)
        Me.Panel2.Controls.Add(Me.Label6)
        Me.Panel2.Controls.Add(Me.chkshowall)
        Me.Panel2.Controls.Add(Me.chkshowfinal)
        Me.Panel2.Controls.Add(Me.chkshowraw)
        Me.Panel2.Controls.Add(Me.txtname)
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Location = New System.Drawing.Point(0, 39)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(778, 89)
        Me.Panel2.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.chkcontains)
        Me.GroupBox1.Controls.Add(Me.chkstartswith)
        Me.GroupBox1.ForeColor = System.Drawing.Color.White
        Me.GroupBox1.Location = New System.Drawing.Point(560, 30)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(211, 53)
        Me.GroupBox1.TabIndex = 6
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "طريقه البحث باسم الصنف"
        '
        'chkcontains
        '
        Me.chkcontains.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkcontains.AutoSize = True
        Me.chkcontains.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkcontains.Location = New System.Drawing.Point(10, 23)
        Me.chkcontains.Name = "chkcontains"
        Me.chkcontains.Size = New System.Drawing.Size(111, 17)
        Me.chkcontains.TabIndex = 1
        Me.chkcontains.Tag = "dontsave"
        Me.chkcontains.Text = "الإسم يحتوى على"
        Me.ToolTip1.SetToolTip(Me.chkcontains, "هذا الاختيار يقوم بالبحث عن اى مقطع مشابه باسم الصنف سواء كان فى اول الاسم او فى اى مقطع منه")
        '
        'chkstartswith
        '
        Me.chkstartswith.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkstartswith.AutoSize = True
        Me.chkstartswith.Checked = True
        Me.chkstartswith.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkstartswith.Location = New System.Drawing.Point(127, 23)
        Me.chkstartswith.Name = "chkstartswith"
        Me.chkstartswith.Size = New System.Drawing.Size(78, 17)
        Me.chkstartswith.TabIndex = 0
        Me.chkstartswith.TabStop = True
        Me.chkstartswith.Tag = "dontsave"
        Me.chkstartswith.Text = "بداية الإسم"
        Me.ToolTip1.SetToolTip(Me.chkstartswith, "هذا الاختيار يقوم بالبحث عن اول مقطع من اسماء الاصناف ، الاصناف التى تبدأ بمعامل البحث")
        '
        'FastSearchMenu
        '
        Me.FastSearchMenu.AutoSize = False
        Me.FastSearchMenu.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.FastSearchMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripDropDownButton1})
        Me.FastSearchMenu.Location = New System.Drawing.Point(0, 0)
        Me.FastSearchMenu.Name = "FastSearchMenu"
        Me.FastSearchMenu.Size = New System.Drawing.Size(778, 27)
        Me.FastSearchMenu.TabIndex = 58
        '
        'ToolStripDropDownButton1
        '
        Me.ToolStripDropDownButton1.AutoSize = False
        Me.ToolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.ToolStripDropDownButton1.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Fastsuppliersearch, Me.ToolStripMenuItem3, Me.maingroupfastsearch, Me.subgroufastsearch, Me.groups3fastsearch})
        Me.ToolStripDropDownButton1.Font = New System.Drawing.Font("Tahoma", 8.25!)
        Me.ToolStripDropDownButton1.ForeColor = System.Drawing.SystemColors.ControlText
        Me.ToolStripDropDownButton1.Image = CType(resources.GetObject("ToolStripDropDownButton1.Image"), System.Drawing.Image)
        Me.ToolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.ToolStripDropDownButton1.Name = "ToolStripDropDownButton1"
        Me.ToolStripDropDownButton1.Size = New System.Drawing.Size(150, 24)
        Me.ToolStripDropDownButton1.Text = "بحث سريع"
        '
        'Fastsuppliersearch
        '
        Me.Fastsuppliersearch.Name = "Fastsuppliersearch"
        Me.Fastsuppliersearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.S), System.Windows.Forms.Keys)
        Me.Fastsuppliersearch.Size = New System.Drawing.Size(301, 22)
        Me.Fastsuppliersearch.Text = "تصفيه أصناف مورد محدد"
        '
        'ToolStripMenuItem3
        '
        Me.ToolStripMenuItem3.Name = "ToolStripMenuItem3"
        Me.ToolStripMenuItem3.Size = New System.Drawing.Size(298, 6)
        '
        'maingroupfastsearch
        '
        Me.maingroupfastsearch.Name = "maingroupfastsearch"
        Me.maingroupfastsearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D1), System.Windows.Forms.Keys)
        Me.maingroupfastsearch.Size = New System.Drawing.Size(301, 22)
        Me.maingroupfastsearch.Text = "تصفيه أصناف مجموعه رئيسيه - تقسيم 1"
        '
        'subgroufastsearch
        '
        Me.subgroufastsearch.Name = "subgroufastsearch"
        Me.subgroufastsearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D2), System.Windows.Forms.Keys)
        Me.subgroufastsearch.Size = New System.Drawing.Size(301, 22)
        Me.subgroufastsearch.Text = "تصفيه أصناف مجموعه فرعيــه - تقسيم 2"
        '
        'groups3fastsearch
        '
        Me.groups3fastsearch.Name = "groups3fastsearch"
        Me.groups3fastsearch.ShortcutKeys = CType((System.Windows.Forms.Keys.Control Or System.Windows.Forms.Keys.D3), System.Windows.Forms.Keys)
        Me.groups3fastsearch.Size = New System.Drawing.Size(301, 22)
        Me.groups3fastsearch.Text = "تصفيه أصناف مجموعه فرعيــه - تقسيم 3"
        '
        'btnshortcut
        '
        Me.btnshortcut.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnshortcut.Location = New System.Drawing.Point(229, 36)
        Me.btnshortcut.Name = "btnshortcut"
        Me.btnshortcut.Size = New System.Drawing.Size(60, 44)
        Me.btnshortcut.TabIndex = 2
        Me.btnshortcut.TabStop = False
        Me.btnshortcut.Text = "بـحــث"
        '
        'txtpartno
        '
        Me.txtpartno.Location = New System.Drawing.Point(295, 60)
        Me.txtpartno.Name = "txtpartno"
        Me.txtpartno.Size = New System.Drawing.Size(132, 21)
        Me.txtpartno.TabIndex = 1
        '
        'Label6
        '
        Me.Label6.ForeColor = System.Drawing.Color.White
        Me.Label6.Location = New System.Drawing.Point(427, 64)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(120, 16)
        Me.Label6.TabIndex = 48
        Me.Label6.Text = "رقم القطعه ( Part no )"
        '
        'chkshowall
        '
        Me.chkshowall.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkshowall.AutoSize = True
        Me.chkshowall.Checked = True
        Me.chkshowall.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkshowall.Location = New System.Drawing.Point(146, 71)
        Me.chkshowall.Name = "chkshowall"
        Me.chkshowall.Size = New System.Drawing.Size(77, 17)
        Me.chkshowall.TabIndex = 5
        Me.chkshowall.TabStop = True
        Me.chkshowall.Tag = "dontsave"
        Me.chkshowall.Text = "كل الأصناف"
        '
        'chkshowfinal
        '
        Me.chkshowfinal.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkshowfinal.AutoSize = True
        Me.chkshowfinal.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkshowfinal.Location = New System.Drawing.Point(146, 50)
        Me.chkshowfinal.Name = "chkshowfinal"
        Me.chkshowfinal.Size = New System.Drawing.Size(77, 17)
        Me.chkshowfinal.TabIndex = 4
        Me.chkshowfinal.Tag = "dontsave"
        Me.chkshowfinal.Text = "أصناف التام"
        '
        'chkshowraw
        '
        Me.chkshowraw.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkshowraw.AutoSize = True
        Me.chkshowraw.ForeColor = System.Drawing.SystemColors.ControlLightLight
        Me.chkshowraw.Location = New System.Drawing.Point(149, 29)
        Me.chkshowraw.Name = "chkshowraw"
        Me.chkshowraw.Size = New System.Drawing.Size(74, 17)
        Me.chkshowraw.TabIndex = 3
        Me.chkshowraw.Tag = "dontsave"
        Me.chkshowraw.Text = "أصناف خام"
        '
        'txtname
        '
        Me.txtname.Location = New System.Drawing.Point(295, 36)
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(132, 21)
        Me.txtname.TabIndex = 0
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(427, 40)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(120, 16)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "إســـم الصنـــف"
        '
        'btnfind
        '
        Me.btnfind.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.btnfind.Location = New System.Drawing.Point(95, 111)
        Me.btnfind.Name = "btnfind"
        Me.btnfind.Size = New System.Drawing.Size(60, 44)
        Me.btnfind.TabIndex = 2
        Me.btnfind.Text = "بـحــث"
        '
        'PanelTree
        '
        Me.PanelTree.BackColor = System.Drawing.Color.Transparent
        Me.PanelTree.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PanelTree.Controls.Add(Me.list1)
        Me.PanelTree.Controls.Add(Me.Panel3)
        Me.PanelTree.Controls.Add(Me.btnfind)
        Me.PanelTree.Controls.Add(Me.Label5)
        Me.PanelTree.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelTree.Location = New System.Drawing.Point(0, 128)
        Me.PanelTree.Name = "PanelTree"
        Me.PanelTree.Padding = New System.Windows.Forms.Padding(0, 0, 0, 5)
        Me.PanelTree.Size = New System.Drawing.Size(778, 292)
        Me.PanelTree.TabIndex = 19
        '
        'list1
        '
        Me.list1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.list1.HideSelection = False
        Me.list1.ItemHeight = 20
        Me.list1.Location = New System.Drawing.Point(64, 24)
        Me.list1.Name = "list1"
        Me.list1.RightToLeftLayout = True
        Me.list1.Size = New System.Drawing.Size(712, 261)
        Me.list1.TabIndex = 1
        '
        'Panel3
        '
        Me.Panel3.BackColor = System.Drawing.Color.Transparent
        Me.Panel3.Controls.Add(Me.Button3)
        Me.Panel3.Controls.Add(Me.Button2)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel3.Location = New System.Drawing.Point(0, 24)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(64, 261)
        Me.Panel3.TabIndex = 2
        '
        'Button3
        '
        Me.Button3.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button3.Location = New System.Drawing.Point(4, 232)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(56, 24)
        Me.Button3.TabIndex = 1
        Me.Button3.Text = "إلغاء"
        '
        'Button2
        '
        Me.Button2.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.Button2.Location = New System.Drawing.Point(4, 204)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(56, 24)
        Me.Button2.TabIndex = 0
        Me.Button2.Text = "إختيار"
        '
        'Label5
        '
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Label5.Cursor = System.Windows.Forms.Cursors.Hand
        Me.Label5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label5.ForeColor = System.Drawing.Color.Black
        Me.Label5.Location = New System.Drawing.Point(0, 0)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(776, 24)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "  بحث بشجره الأصناف  "
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'data1
        '
        Me.data1.AllowUserToAddRows = False
        Me.data1.AllowUserToDeleteRows = False
        Me.data1.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.data1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.data1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.data1.Location = New System.Drawing.Point(0, 420)
        Me.data1.Name = "data1"
        Me.data1.ReadOnly = True
        Me.data1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.data1.Size = New System.Drawing.Size(778, 211)
        Me.data1.TabIndex = 100
        '
        'FrmFindItem
        '
        Me.AcceptButton = Me.btnfind
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 14)
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(778, 673)
        Me.Controls.Add(Me.data1)
        Me.Controls.Add(Me.PanelTree)
        Me.Controls.Add(Me.Panel2)
        Me.Name = "FrmFindItem"
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.Panel2, 0)
        Me.Controls.SetChildIndex(Me.PanelTree, 0)
        Me.Controls.SetChildIndex(Me.data1, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.FastSearchMenu.ResumeLayout(False)
        Me.FastSearchMenu.PerformLayout()
        Me.PanelTree.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        CType(Me.data1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnfind As System.Windows.Forms.Button
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents chkshowall As System.Windows.Forms.RadioButton
    Friend WithEvents chkshowfinal As System.Windows.Forms.RadioButton
    Friend WithEvents chkshowraw As System.Windows.Forms.RadioButton
    Friend WithEvents PanelTree As System.Windows.Forms.Panel
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents list1 As System.Windows.Forms.TreeView
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents data1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnshortcut As System.Windows.Forms.Button
    Friend WithEvents FastSearchMenu As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripDropDownButton1 As System.Windows.Forms.ToolStripDropDownButton
    Friend WithEvents Fastsuppliersearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents maingroupfastsearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents subgroufastsearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents groups3fastsearch As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents chkcontains As System.Windows.Forms.RadioButton
    Friend WithEvents chkstartswith As System.Windows.Forms.RadioButton
    Friend WithEvents txtpartno As System.Windows.Forms.TextBox
End Class
