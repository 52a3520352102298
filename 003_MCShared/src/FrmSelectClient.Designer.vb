<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FrmSelectClient
    Inherits AddBase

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
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnsearch = New System.Windows.Forms.Button
        Me.txtphone = New System.Windows.Forms.TextBox
        Me.Label5 = New System.Windows.Forms.Label
        Me.txtname = New System.Windows.Forms.TextBox
        Me.Label4 = New System.Windows.Forms.Label
        Me.Grd = New System.Windows.Forms.DataGridView
        Me.txtaddress = New System.Windows.Forms.TextBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.txtbranch = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.Label12 = New System.Windows.Forms.Label
        Me.txtctype = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.txtarea = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.txtcity = New SoftexEngine.SoftexCTLS2.ComboX2
        Me.Label9 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.BtnAddNewClient = New System.Windows.Forms.Button
        Me.txtmanualcode = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.BaseTopPanel.SuspendLayout()
        CType(Me.Grd, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(716, 56)
        Me.lbltitle.Text = "بحث عن عميل محدد"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(716, 56)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 456)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(716, 48)
        '
        'btnsearch
        '
        Me.btnsearch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnsearch.ForeColor = System.Drawing.SystemColors.ControlText
        Me.btnsearch.Location = New System.Drawing.Point(136, 158)
        Me.btnsearch.Name = "btnsearch"
        Me.btnsearch.Size = New System.Drawing.Size(100, 35)
        Me.btnsearch.TabIndex = 8
        Me.btnsearch.Text = "بحث"
        Me.btnsearch.UseVisualStyleBackColor = True
        '
        'txtphone
        '
        Me.txtphone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtphone.Location = New System.Drawing.Point(400, 132)
        Me.txtphone.MaxLength = 50
        Me.txtphone.Name = "txtphone"
        Me.txtphone.Size = New System.Drawing.Size(152, 21)
        Me.txtphone.TabIndex = 2
        '
        'Label5
        '
        Me.Label5.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label5.BackColor = System.Drawing.Color.Transparent
        Me.Label5.ForeColor = System.Drawing.Color.White
        Me.Label5.Location = New System.Drawing.Point(404, 115)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(148, 16)
        Me.Label5.TabIndex = 33
        Me.Label5.Text = "تليفون / موبايل"
        '
        'txtname
        '
        Me.txtname.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtname.Location = New System.Drawing.Point(400, 83)
        Me.txtname.MaxLength = 50
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(310, 21)
        Me.txtname.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label4.BackColor = System.Drawing.Color.Transparent
        Me.Label4.ForeColor = System.Drawing.Color.White
        Me.Label4.Location = New System.Drawing.Point(562, 66)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(148, 16)
        Me.Label4.TabIndex = 32
        Me.Label4.Text = "إسم العميل"
        '
        'Grd
        '
        Me.Grd.AllowUserToAddRows = False
        Me.Grd.AllowUserToDeleteRows = False
        Me.Grd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Grd.Location = New System.Drawing.Point(0, 199)
        Me.Grd.Name = "Grd"
        Me.Grd.ReadOnly = True
        Me.Grd.Size = New System.Drawing.Size(716, 257)
        Me.Grd.TabIndex = 34
        '
        'txtaddress
        '
        Me.txtaddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtaddress.Location = New System.Drawing.Point(138, 132)
        Me.txtaddress.MaxLength = 50
        Me.txtaddress.Name = "txtaddress"
        Me.txtaddress.Size = New System.Drawing.Size(256, 21)
        Me.txtaddress.TabIndex = 3
        '
        'Label1
        '
        Me.Label1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.BackColor = System.Drawing.Color.Transparent
        Me.Label1.ForeColor = System.Drawing.Color.White
        Me.Label1.Location = New System.Drawing.Point(246, 115)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(148, 16)
        Me.Label1.TabIndex = 36
        Me.Label1.Text = "عنوان"
        '
        'txtbranch
        '
        Me.txtbranch.AllowSelectNone = True
        Me.txtbranch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtbranch.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtbranch.FreeEdit = False
        Me.txtbranch.IsListLoaded = False
        Me.txtbranch.Location = New System.Drawing.Point(137, 83)
        Me.txtbranch.Name = "txtbranch"
        Me.txtbranch.Size = New System.Drawing.Size(257, 21)
        Me.txtbranch.TabIndex = 7
        '
        'Label12
        '
        Me.Label12.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label12.BackColor = System.Drawing.Color.Transparent
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label12.ForeColor = System.Drawing.Color.White
        Me.Label12.Location = New System.Drawing.Point(246, 67)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(148, 16)
        Me.Label12.TabIndex = 50
        Me.Label12.Text = "يتبع منفذ بيع / فـــرع"
        '
        'txtctype
        '
        Me.txtctype.AllowSelectNone = True
        Me.txtctype.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtctype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtctype.FreeEdit = False
        Me.txtctype.IsListLoaded = False
        Me.txtctype.Location = New System.Drawing.Point(558, 172)
        Me.txtctype.Name = "txtctype"
        Me.txtctype.Size = New System.Drawing.Size(152, 21)
        Me.txtctype.TabIndex = 4
        '
        'txtarea
        '
        Me.txtarea.AllowSelectNone = True
        Me.txtarea.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtarea.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtarea.FreeEdit = False
        Me.txtarea.IsListLoaded = False
        Me.txtarea.Location = New System.Drawing.Point(242, 172)
        Me.txtarea.Name = "txtarea"
        Me.txtarea.Size = New System.Drawing.Size(152, 21)
        Me.txtarea.TabIndex = 6
        '
        'txtcity
        '
        Me.txtcity.AllowSelectNone = True
        Me.txtcity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.txtcity.FreeEdit = False
        Me.txtcity.IsListLoaded = False
        Me.txtcity.Location = New System.Drawing.Point(400, 172)
        Me.txtcity.Name = "txtcity"
        Me.txtcity.Size = New System.Drawing.Size(152, 21)
        Me.txtcity.TabIndex = 5
        '
        'Label9
        '
        Me.Label9.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label9.BackColor = System.Drawing.Color.Transparent
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label9.ForeColor = System.Drawing.Color.White
        Me.Label9.Location = New System.Drawing.Point(558, 156)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(152, 16)
        Me.Label9.TabIndex = 48
        Me.Label9.Text = "تقسيم العميــل"
        '
        'Label10
        '
        Me.Label10.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label10.BackColor = System.Drawing.Color.Transparent
        Me.Label10.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label10.ForeColor = System.Drawing.Color.White
        Me.Label10.Location = New System.Drawing.Point(246, 156)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(148, 16)
        Me.Label10.TabIndex = 47
        Me.Label10.Text = "يتبع منطقه"
        '
        'Label11
        '
        Me.Label11.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label11.BackColor = System.Drawing.Color.Transparent
        Me.Label11.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.Label11.ForeColor = System.Drawing.Color.White
        Me.Label11.Location = New System.Drawing.Point(404, 156)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(148, 16)
        Me.Label11.TabIndex = 46
        Me.Label11.Text = "يتبع محافظة"
        '
        'BtnAddNewClient
        '
        Me.BtnAddNewClient.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.BtnAddNewClient.ForeColor = System.Drawing.SystemColors.ControlText
        Me.BtnAddNewClient.Location = New System.Drawing.Point(4, 158)
        Me.BtnAddNewClient.Name = "BtnAddNewClient"
        Me.BtnAddNewClient.Size = New System.Drawing.Size(128, 35)
        Me.BtnAddNewClient.TabIndex = 9
        Me.BtnAddNewClient.Text = "إضافه عميل جديد"
        Me.BtnAddNewClient.UseVisualStyleBackColor = True
        '
        'txtmanualcode
        '
        Me.txtmanualcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtmanualcode.Location = New System.Drawing.Point(558, 132)
        Me.txtmanualcode.MaxLength = 50
        Me.txtmanualcode.Name = "txtmanualcode"
        Me.txtmanualcode.Size = New System.Drawing.Size(152, 21)
        Me.txtmanualcode.TabIndex = 1
        '
        'Label2
        '
        Me.Label2.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label2.BackColor = System.Drawing.Color.Transparent
        Me.Label2.ForeColor = System.Drawing.Color.White
        Me.Label2.Location = New System.Drawing.Point(562, 115)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(148, 16)
        Me.Label2.TabIndex = 101
        Me.Label2.Text = "كود بحث يدوى"
        '
        'FrmSelectClient
        '
        Me.AcceptButton = Me.btnsearch
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(716, 504)
        Me.Controls.Add(Me.txtmanualcode)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.BtnAddNewClient)
        Me.Controls.Add(Me.txtbranch)
        Me.Controls.Add(Me.Label12)
        Me.Controls.Add(Me.txtctype)
        Me.Controls.Add(Me.txtarea)
        Me.Controls.Add(Me.txtcity)
        Me.Controls.Add(Me.Label9)
        Me.Controls.Add(Me.Label10)
        Me.Controls.Add(Me.Label11)
        Me.Controls.Add(Me.txtaddress)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Grd)
        Me.Controls.Add(Me.txtphone)
        Me.Controls.Add(Me.Label5)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.Label4)
        Me.Controls.Add(Me.btnsearch)
        Me.Name = "FrmSelectClient"
        Me.Controls.SetChildIndex(Me.btnsearch, 0)
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.Label4, 0)
        Me.Controls.SetChildIndex(Me.txtname, 0)
        Me.Controls.SetChildIndex(Me.Label5, 0)
        Me.Controls.SetChildIndex(Me.txtphone, 0)
        Me.Controls.SetChildIndex(Me.Grd, 0)
        Me.Controls.SetChildIndex(Me.Label1, 0)
        Me.Controls.SetChildIndex(Me.txtaddress, 0)
        Me.Controls.SetChildIndex(Me.Label11, 0)
        Me.Controls.SetChildIndex(Me.Label10, 0)
        Me.Controls.SetChildIndex(Me.Label9, 0)
        Me.Controls.SetChildIndex(Me.txtcity, 0)
        Me.Controls.SetChildIndex(Me.txtarea, 0)
        Me.Controls.SetChildIndex(Me.txtctype, 0)
        Me.Controls.SetChildIndex(Me.Label12, 0)
        Me.Controls.SetChildIndex(Me.txtbranch, 0)
        Me.Controls.SetChildIndex(Me.BtnAddNewClient, 0)
        Me.Controls.SetChildIndex(Me.Label2, 0)
        Me.Controls.SetChildIndex(Me.txtmanualcode, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        CType(Me.Grd, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout

End Sub
    Friend WithEvents btnsearch As System.Windows.Forms.Button
    Friend WithEvents txtphone As System.Windows.Forms.TextBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Grd As System.Windows.Forms.DataGridView
    Friend WithEvents txtaddress As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents txtbranch As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents txtctype As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtarea As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtcity As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents BtnAddNewClient As System.Windows.Forms.Button
    Friend WithEvents txtmanualcode As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
End Class
