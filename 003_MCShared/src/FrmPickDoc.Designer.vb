<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmPickDoc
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

    Friend WithEvents BtnFilterByDate As System.Windows.Forms.Button
    Friend WithEvents BtnFilterByCode As System.Windows.Forms.Button
    Friend WithEvents txtdoctype As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents chkbycode As System.Windows.Forms.RadioButton
    Friend WithEvents chkbydate As System.Windows.Forms.RadioButton
    Friend WithEvents paneltop As System.Windows.Forms.Panel
    Friend WithEvents txtstore As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents Grd As System.Windows.Forms.DataGridView
    Friend WithEvents txtsidename As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents panelmiddle As System.Windows.Forms.Panel
    '''<summary>
    '''Required method for Designer support - do not modify
    '''the contents of this method with the code editor.
    '''</summary>
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.paneltop = New System.Windows.Forms.Panel
        Me.txtsidename = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.txtstore = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.chkbydate = New System.Windows.Forms.RadioButton
        Me.chkbycode = New System.Windows.Forms.RadioButton
        Me.txtdoctype = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.BtnFilterByCode = New System.Windows.Forms.Button
        Me.BtnFilterByDate = New System.Windows.Forms.Button
        Me.panelmiddle = New System.Windows.Forms.Panel
        Me.Grd = New System.Windows.Forms.DataGridView
        Me.BaseTopPanel.SuspendLayout()
        Me.paneltop.SuspendLayout()
        Me.panelmiddle.SuspendLayout()
        CType(Me.Grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(788, 56)
        Me.lbltitle.Text = "رجاء إختيار الإذن"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(788, 56)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 429)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(788, 41)
        '
        'paneltop
        '
        Me.paneltop.Controls.Add(Me.txtsidename)
        Me.paneltop.Controls.Add(Me.txtstore)
        Me.paneltop.Controls.Add(Me.chkbydate)
        Me.paneltop.Controls.Add(Me.chkbycode)
        Me.paneltop.Controls.Add(Me.txtdoctype)
        Me.paneltop.Controls.Add(Me.BtnFilterByCode)
        Me.paneltop.Controls.Add(Me.BtnFilterByDate)
        Me.paneltop.Dock = System.Windows.Forms.DockStyle.Top
        Me.paneltop.Location = New System.Drawing.Point(0, 56)
        Me.paneltop.Name = "paneltop"
        Me.paneltop.Size = New System.Drawing.Size(788, 71)
        Me.paneltop.TabIndex = 3
        '
        'txtsidename
        '
        Me.txtsidename.AllowSelectNone = False
        Me.txtsidename.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtsidename.FreeEdit = False
        Me.txtsidename.IsListLoaded = False
        Me.txtsidename.Location = New System.Drawing.Point(5, 14)
        Me.txtsidename.Name = "txtsidename"
        Me.txtsidename.Size = New System.Drawing.Size(523, 21)
        Me.txtsidename.TabIndex = 2
        '
        'txtstore
        '
        Me.txtstore.AllowSelectNone = False
        Me.txtstore.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtstore.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtstore.FreeEdit = False
        Me.txtstore.IsListLoaded = False
        Me.txtstore.Items.AddRange(New Object() {"إذن إضافه أصناف", "إذن صرف أصناف", "إذن إضافه مشتريات", "إذن مرتجع مشتريات", "فاتورة مبيعات", "إذن مرتجع مبيعات", "تحويلات مخزنيه"})
        Me.txtstore.Location = New System.Drawing.Point(539, 44)
        Me.txtstore.Name = "txtstore"
        Me.txtstore.Size = New System.Drawing.Size(244, 21)
        Me.txtstore.TabIndex = 1
        '
        'chkbydate
        '
        Me.chkbydate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.chkbydate.ForeColor = System.Drawing.Color.Black
        Me.chkbydate.Location = New System.Drawing.Point(120, 45)
        Me.chkbydate.Name = "chkbydate"
        Me.chkbydate.Size = New System.Drawing.Size(117, 17)
        Me.chkbydate.TabIndex = 5
        Me.chkbydate.Text = "ترتيب بالتاريخ"
        Me.chkbydate.UseVisualStyleBackColor = False
        '
        'chkbycode
        '
        Me.chkbycode.Checked = True
        Me.chkbycode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.chkbycode.ForeColor = System.Drawing.Color.Black
        Me.chkbycode.Location = New System.Drawing.Point(5, 45)
        Me.chkbycode.Name = "chkbycode"
        Me.chkbycode.Size = New System.Drawing.Size(109, 17)
        Me.chkbycode.TabIndex = 6
        Me.chkbycode.TabStop = True
        Me.chkbycode.Text = "ترتيب بالرقــم"
        Me.chkbycode.UseVisualStyleBackColor = False
        '
        'txtdoctype
        '
        Me.txtdoctype.AllowSelectNone = False
        Me.txtdoctype.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtdoctype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtdoctype.FreeEdit = False
        Me.txtdoctype.IsListLoaded = False
        Me.txtdoctype.Location = New System.Drawing.Point(539, 14)
        Me.txtdoctype.Name = "txtdoctype"
        Me.txtdoctype.Size = New System.Drawing.Size(243, 21)
        Me.txtdoctype.TabIndex = 0
        '
        'BtnFilterByCode
        '
        Me.BtnFilterByCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFilterByCode.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnFilterByCode.Location = New System.Drawing.Point(243, 41)
        Me.BtnFilterByCode.Name = "BtnFilterByCode"
        Me.BtnFilterByCode.Size = New System.Drawing.Size(140, 24)
        Me.BtnFilterByCode.TabIndex = 4
        Me.BtnFilterByCode.Text = "تصفيه بالرقم"
        '
        'BtnFilterByDate
        '
        Me.BtnFilterByDate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnFilterByDate.FlatStyle = System.Windows.Forms.FlatStyle.System
        Me.BtnFilterByDate.Location = New System.Drawing.Point(388, 41)
        Me.BtnFilterByDate.Name = "BtnFilterByDate"
        Me.BtnFilterByDate.Size = New System.Drawing.Size(140, 24)
        Me.BtnFilterByDate.TabIndex = 3
        Me.BtnFilterByDate.Text = "تصفيه بالتاريخ"
        '
        'panelmiddle
        '
        Me.panelmiddle.BackColor = System.Drawing.Color.Transparent
        Me.panelmiddle.Controls.Add(Me.Grd)
        Me.panelmiddle.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelmiddle.Location = New System.Drawing.Point(0, 127)
        Me.panelmiddle.Name = "panelmiddle"
        Me.panelmiddle.Padding = New System.Windows.Forms.Padding(5)
        Me.panelmiddle.Size = New System.Drawing.Size(788, 302)
        Me.panelmiddle.TabIndex = 19
        '
        'Grd
        '
        Me.Grd.AllowUserToAddRows = False
        Me.Grd.AllowUserToDeleteRows = False
        Me.Grd.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.Grd.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.Grd.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.Grd.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Grd.Location = New System.Drawing.Point(5, 5)
        Me.Grd.Name = "Grd"
        Me.Grd.ReadOnly = True
        Me.Grd.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.Grd.Size = New System.Drawing.Size(778, 292)
        Me.Grd.TabIndex = 0
        '
        'FrmPickDoc
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(788, 470)
        Me.Controls.Add(Me.panelmiddle)
        Me.Controls.Add(Me.paneltop)
        Me.MaximizeBox = True
        Me.MinimizeBox = True
        Me.Name = "FrmPickDoc"
        Me.Opacity = 0.98
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.paneltop, 0)
        Me.Controls.SetChildIndex(Me.panelmiddle, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.paneltop.ResumeLayout(False)
        Me.panelmiddle.ResumeLayout(False)
        CType(Me.Grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
End Class
