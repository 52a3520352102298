<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AddClient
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

    Friend WithEvents GroupStartingBalance As System.Windows.Forms.GroupBox
    Friend WithEvents txtbalance As SoftexEngine.SoftexCTLS2.DecimalX
    Friend WithEvents txtstartdate As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblstartbalance As System.Windows.Forms.Label
    Friend WithEvents lblstartbalancedate As System.Windows.Forms.Label
    Friend WithEvents txtperson As System.Windows.Forms.TextBox
    Friend WithEvents lblcontactperson As System.Windows.Forms.Label
    Friend WithEvents txtmobile As System.Windows.Forms.TextBox
    Friend WithEvents lblmobile As System.Windows.Forms.Label
    Friend WithEvents txtfax As System.Windows.Forms.TextBox
    Friend WithEvents lblfax As System.Windows.Forms.Label
    Friend WithEvents txtphone As System.Windows.Forms.TextBox
    Friend WithEvents lblphone As System.Windows.Forms.Label
    Friend WithEvents txtaddress As System.Windows.Forms.TextBox
    Friend WithEvents lbladdress As System.Windows.Forms.Label
    Friend WithEvents txtname As System.Windows.Forms.TextBox
    Friend WithEvents lblname As System.Windows.Forms.Label
    Friend WithEvents GroupClassification As System.Windows.Forms.GroupBox
    Friend WithEvents lblctype As System.Windows.Forms.Label
    Friend WithEvents lblarea As System.Windows.Forms.Label
    Friend WithEvents lblcity As System.Windows.Forms.Label
    Friend WithEvents txtctype As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtarea As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtcity As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents txtbranch As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents GroupCreditFacilities As System.Windows.Forms.GroupBox
    Friend WithEvents PanelCredit As System.Windows.Forms.Panel
    Friend WithEvents txtfreedays As SoftexEngine.SoftexCTLS2.LongX
    Friend WithEvents lbldays As System.Windows.Forms.Label
    Friend WithEvents txtclimit As SoftexEngine.SoftexCTLS2.DecimalX
    Friend WithEvents LblPayWithinDays As System.Windows.Forms.Label
    Friend WithEvents lblcreditlimit As System.Windows.Forms.Label
    Friend WithEvents chkpaymenttype_Credit As System.Windows.Forms.RadioButton
    Friend WithEvents chkpaymenttype_Cash As System.Windows.Forms.RadioButton
    Friend WithEvents txtsalesman As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents lblsalesman As System.Windows.Forms.Label
    Friend WithEvents ChkAddToRoute As System.Windows.Forms.CheckBox
    Friend WithEvents txtroute As SoftexEngine.SoftexCTLS2.ComboX2
    Friend WithEvents lblaccountingcode As System.Windows.Forms.Label
    Friend WithEvents TxtAccCode As SoftexEngine.SoftexCTLS2.LongX
    Friend WithEvents lblmanualcode As System.Windows.Forms.Label
    Friend WithEvents txtmanualcode As System.Windows.Forms.TextBox
    Friend WithEvents txtcommercialNo As System.Windows.Forms.TextBox
    Friend WithEvents txttaxesno As System.Windows.Forms.TextBox
    Friend WithEvents lblcommercialno As System.Windows.Forms.Label
    Friend WithEvents lbltaxesno As System.Windows.Forms.Label
    Friend WithEvents lblbranch As System.Windows.Forms.Label
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.GroupStartingBalance = New System.Windows.Forms.GroupBox()
        Me.txtbalance = New SoftexEngine.SoftexCTLS2.DecimalX()
        Me.txtstartdate = New System.Windows.Forms.DateTimePicker()
        Me.lblstartbalance = New System.Windows.Forms.Label()
        Me.lblstartbalancedate = New System.Windows.Forms.Label()
        Me.txtperson = New System.Windows.Forms.TextBox()
        Me.lblcontactperson = New System.Windows.Forms.Label()
        Me.txtmobile = New System.Windows.Forms.TextBox()
        Me.lblmobile = New System.Windows.Forms.Label()
        Me.txtfax = New System.Windows.Forms.TextBox()
        Me.lblfax = New System.Windows.Forms.Label()
        Me.txtphone = New System.Windows.Forms.TextBox()
        Me.lblphone = New System.Windows.Forms.Label()
        Me.txtaddress = New System.Windows.Forms.TextBox()
        Me.lbladdress = New System.Windows.Forms.Label()
        Me.txtname = New System.Windows.Forms.TextBox()
        Me.lblname = New System.Windows.Forms.Label()
        Me.GroupClassification = New System.Windows.Forms.GroupBox()
        Me.txtsalesman = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.txtbranch = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.lblbranch = New System.Windows.Forms.Label()
        Me.txtctype = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.txtarea = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.txtcity = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.lblctype = New System.Windows.Forms.Label()
        Me.lblarea = New System.Windows.Forms.Label()
        Me.lblcity = New System.Windows.Forms.Label()
        Me.lblsalesman = New System.Windows.Forms.Label()
        Me.GroupCreditFacilities = New System.Windows.Forms.GroupBox()
        Me.PanelCredit = New System.Windows.Forms.Panel()
        Me.txtfreedays = New SoftexEngine.SoftexCTLS2.LongX()
        Me.lbldays = New System.Windows.Forms.Label()
        Me.txtclimit = New SoftexEngine.SoftexCTLS2.DecimalX()
        Me.LblPayWithinDays = New System.Windows.Forms.Label()
        Me.lblcreditlimit = New System.Windows.Forms.Label()
        Me.chkpaymenttype_Credit = New System.Windows.Forms.RadioButton()
        Me.chkpaymenttype_Cash = New System.Windows.Forms.RadioButton()
        Me.ChkAddToRoute = New System.Windows.Forms.CheckBox()
        Me.txtroute = New SoftexEngine.SoftexCTLS2.ComboX2()
        Me.lblaccountingcode = New System.Windows.Forms.Label()
        Me.TxtAccCode = New SoftexEngine.SoftexCTLS2.LongX()
        Me.lblmanualcode = New System.Windows.Forms.Label()
        Me.txtmanualcode = New System.Windows.Forms.TextBox()
        Me.txtcommercialNo = New System.Windows.Forms.TextBox()
        Me.txttaxesno = New System.Windows.Forms.TextBox()
        Me.lblcommercialno = New System.Windows.Forms.Label()
        Me.lbltaxesno = New System.Windows.Forms.Label()
        Me.BaseTopPanel.SuspendLayout()
        Me.GroupStartingBalance.SuspendLayout()
        Me.GroupClassification.SuspendLayout()
        Me.GroupCreditFacilities.SuspendLayout()
        Me.PanelCredit.SuspendLayout()
        Me.SuspendLayout()
        '
        'lbltitle
        '
        Me.lbltitle.Size = New System.Drawing.Size(717, 60)
        Me.lbltitle.Text = "إضافه بيانات عميل جديد"
        '
        'BaseTopPanel
        '
        Me.BaseTopPanel.Size = New System.Drawing.Size(717, 60)
        '
        'BaseBottomPanel
        '
        Me.BaseBottomPanel.Location = New System.Drawing.Point(0, 433)
        Me.BaseBottomPanel.Size = New System.Drawing.Size(717, 43)
        Me.BaseBottomPanel.TabIndex = 7
        '
        'GroupStartingBalance
        '
        Me.GroupStartingBalance.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupStartingBalance.Controls.Add(Me.txtbalance)
        Me.GroupStartingBalance.Controls.Add(Me.txtstartdate)
        Me.GroupStartingBalance.Controls.Add(Me.lblstartbalance)
        Me.GroupStartingBalance.Controls.Add(Me.lblstartbalancedate)
        Me.GroupStartingBalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GroupStartingBalance.ForeColor = System.Drawing.Color.White
        Me.GroupStartingBalance.Location = New System.Drawing.Point(364, 316)
        Me.GroupStartingBalance.Name = "GroupStartingBalance"
        Me.GroupStartingBalance.Size = New System.Drawing.Size(345, 79)
        Me.GroupStartingBalance.TabIndex = 11
        Me.GroupStartingBalance.TabStop = False
        Me.GroupStartingBalance.Tag = ""
        Me.GroupStartingBalance.Text = "رصيد أول المدة"
        '
        'txtbalance
        '
        Me.txtbalance.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtbalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtbalance.FormatString = "0.00"
        Me.txtbalance.Location = New System.Drawing.Point(6, 36)
        Me.txtbalance.MaxLength = 18
        Me.txtbalance.MaxValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtbalance.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtbalance.Name = "txtbalance"
        Me.txtbalance.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtbalance.Size = New System.Drawing.Size(126, 21)
        Me.txtbalance.TabIndex = 1
        Me.txtbalance.Text = "0.00"
        '
        'txtstartdate
        '
        Me.txtstartdate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtstartdate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtstartdate.Location = New System.Drawing.Point(141, 36)
        Me.txtstartdate.Name = "txtstartdate"
        Me.txtstartdate.Size = New System.Drawing.Size(198, 21)
        Me.txtstartdate.TabIndex = 0
        '
        'lblstartbalance
        '
        Me.lblstartbalance.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblstartbalance.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblstartbalance.ForeColor = System.Drawing.Color.White
        Me.lblstartbalance.Location = New System.Drawing.Point(6, 20)
        Me.lblstartbalance.Name = "lblstartbalance"
        Me.lblstartbalance.Size = New System.Drawing.Size(129, 16)
        Me.lblstartbalance.TabIndex = 34
        Me.lblstartbalance.Text = "رصيـــد"
        '
        'lblstartbalancedate
        '
        Me.lblstartbalancedate.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblstartbalancedate.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblstartbalancedate.ForeColor = System.Drawing.Color.White
        Me.lblstartbalancedate.Location = New System.Drawing.Point(145, 20)
        Me.lblstartbalancedate.Name = "lblstartbalancedate"
        Me.lblstartbalancedate.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.lblstartbalancedate.Size = New System.Drawing.Size(194, 16)
        Me.lblstartbalancedate.TabIndex = 33
        Me.lblstartbalancedate.Text = "تاريــخ"
        '
        'txtperson
        '
        Me.txtperson.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtperson.Location = New System.Drawing.Point(427, 129)
        Me.txtperson.MaxLength = 100
        Me.txtperson.Name = "txtperson"
        Me.txtperson.Size = New System.Drawing.Size(282, 21)
        Me.txtperson.TabIndex = 2
        '
        'lblcontactperson
        '
        Me.lblcontactperson.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcontactperson.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblcontactperson.ForeColor = System.Drawing.Color.White
        Me.lblcontactperson.Location = New System.Drawing.Point(427, 113)
        Me.lblcontactperson.Name = "lblcontactperson"
        Me.lblcontactperson.Size = New System.Drawing.Size(284, 16)
        Me.lblcontactperson.TabIndex = 41
        Me.lblcontactperson.Text = "الشخص المسئول"
        '
        'txtmobile
        '
        Me.txtmobile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtmobile.Location = New System.Drawing.Point(282, 173)
        Me.txtmobile.MaxLength = 50
        Me.txtmobile.Name = "txtmobile"
        Me.txtmobile.Size = New System.Drawing.Size(141, 21)
        Me.txtmobile.TabIndex = 6
        '
        'lblmobile
        '
        Me.lblmobile.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblmobile.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblmobile.ForeColor = System.Drawing.Color.White
        Me.lblmobile.Location = New System.Drawing.Point(282, 157)
        Me.lblmobile.Name = "lblmobile"
        Me.lblmobile.Size = New System.Drawing.Size(143, 13)
        Me.lblmobile.TabIndex = 40
        Me.lblmobile.Text = "موبايل"
        '
        'txtfax
        '
        Me.txtfax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtfax.Location = New System.Drawing.Point(429, 173)
        Me.txtfax.MaxLength = 50
        Me.txtfax.Name = "txtfax"
        Me.txtfax.Size = New System.Drawing.Size(131, 21)
        Me.txtfax.TabIndex = 5
        '
        'lblfax
        '
        Me.lblfax.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblfax.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblfax.ForeColor = System.Drawing.Color.White
        Me.lblfax.Location = New System.Drawing.Point(429, 157)
        Me.lblfax.Name = "lblfax"
        Me.lblfax.Size = New System.Drawing.Size(133, 13)
        Me.lblfax.TabIndex = 39
        Me.lblfax.Text = "فاكس"
        '
        'txtphone
        '
        Me.txtphone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtphone.Location = New System.Drawing.Point(566, 173)
        Me.txtphone.MaxLength = 50
        Me.txtphone.Name = "txtphone"
        Me.txtphone.Size = New System.Drawing.Size(143, 21)
        Me.txtphone.TabIndex = 4
        '
        'lblphone
        '
        Me.lblphone.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblphone.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblphone.ForeColor = System.Drawing.Color.White
        Me.lblphone.Location = New System.Drawing.Point(565, 157)
        Me.lblphone.Name = "lblphone"
        Me.lblphone.Size = New System.Drawing.Size(146, 13)
        Me.lblphone.TabIndex = 38
        Me.lblphone.Text = "تليفون"
        '
        'txtaddress
        '
        Me.txtaddress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtaddress.Location = New System.Drawing.Point(282, 217)
        Me.txtaddress.MaxLength = 200
        Me.txtaddress.Multiline = True
        Me.txtaddress.Name = "txtaddress"
        Me.txtaddress.Size = New System.Drawing.Size(427, 52)
        Me.txtaddress.TabIndex = 7
        '
        'lbladdress
        '
        Me.lbladdress.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbladdress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbladdress.ForeColor = System.Drawing.Color.White
        Me.lbladdress.Location = New System.Drawing.Point(282, 201)
        Me.lbladdress.Name = "lbladdress"
        Me.lbladdress.Size = New System.Drawing.Size(429, 16)
        Me.lbladdress.TabIndex = 37
        Me.lbladdress.Text = "عنوان العميل"
        '
        'txtname
        '
        Me.txtname.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtname.Location = New System.Drawing.Point(427, 85)
        Me.txtname.MaxLength = 150
        Me.txtname.Name = "txtname"
        Me.txtname.Size = New System.Drawing.Size(282, 21)
        Me.txtname.TabIndex = 0
        '
        'lblname
        '
        Me.lblname.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblname.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblname.ForeColor = System.Drawing.Color.White
        Me.lblname.Location = New System.Drawing.Point(427, 69)
        Me.lblname.Name = "lblname"
        Me.lblname.Size = New System.Drawing.Size(284, 16)
        Me.lblname.TabIndex = 36
        Me.lblname.Text = "إســم العميل"
        '
        'GroupClassification
        '
        Me.GroupClassification.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupClassification.Controls.Add(Me.txtsalesman)
        Me.GroupClassification.Controls.Add(Me.txtbranch)
        Me.GroupClassification.Controls.Add(Me.lblbranch)
        Me.GroupClassification.Controls.Add(Me.txtctype)
        Me.GroupClassification.Controls.Add(Me.txtarea)
        Me.GroupClassification.Controls.Add(Me.txtcity)
        Me.GroupClassification.Controls.Add(Me.lblctype)
        Me.GroupClassification.Controls.Add(Me.lblarea)
        Me.GroupClassification.Controls.Add(Me.lblcity)
        Me.GroupClassification.Controls.Add(Me.lblsalesman)
        Me.GroupClassification.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GroupClassification.ForeColor = System.Drawing.Color.White
        Me.GroupClassification.Location = New System.Drawing.Point(8, 70)
        Me.GroupClassification.Name = "GroupClassification"
        Me.GroupClassification.Size = New System.Drawing.Size(265, 240)
        Me.GroupClassification.TabIndex = 8
        Me.GroupClassification.TabStop = False
        Me.GroupClassification.Text = "موقع العميل الجغرافى  / تقسيم العميل"
        '
        'txtsalesman
        '
        Me.txtsalesman.AllowSelectNone = True
        Me.txtsalesman.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtsalesman.FreeEdit = False
        Me.txtsalesman.IsListLoaded = False
        Me.txtsalesman.Location = New System.Drawing.Point(10, 211)
        Me.txtsalesman.Name = "txtsalesman"
        Me.txtsalesman.Size = New System.Drawing.Size(242, 21)
        Me.txtsalesman.TabIndex = 4
        '
        'txtbranch
        '
        Me.txtbranch.AllowSelectNone = True
        Me.txtbranch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtbranch.FreeEdit = False
        Me.txtbranch.IsListLoaded = False
        Me.txtbranch.Location = New System.Drawing.Point(10, 51)
        Me.txtbranch.Name = "txtbranch"
        Me.txtbranch.Size = New System.Drawing.Size(242, 21)
        Me.txtbranch.TabIndex = 0
        Me.txtbranch.Tag = "save"
        '
        'lblbranch
        '
        Me.lblbranch.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblbranch.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblbranch.ForeColor = System.Drawing.Color.White
        Me.lblbranch.Location = New System.Drawing.Point(10, 35)
        Me.lblbranch.Name = "lblbranch"
        Me.lblbranch.Size = New System.Drawing.Size(245, 16)
        Me.lblbranch.TabIndex = 42
        Me.lblbranch.Text = "يتبع منفذ بيع / فـــرع"
        '
        'txtctype
        '
        Me.txtctype.AllowSelectNone = True
        Me.txtctype.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtctype.FreeEdit = False
        Me.txtctype.IsListLoaded = False
        Me.txtctype.Location = New System.Drawing.Point(10, 171)
        Me.txtctype.Name = "txtctype"
        Me.txtctype.Size = New System.Drawing.Size(242, 21)
        Me.txtctype.TabIndex = 3
        '
        'txtarea
        '
        Me.txtarea.AllowSelectNone = True
        Me.txtarea.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtarea.FreeEdit = False
        Me.txtarea.IsListLoaded = False
        Me.txtarea.Location = New System.Drawing.Point(10, 131)
        Me.txtarea.Name = "txtarea"
        Me.txtarea.Size = New System.Drawing.Size(242, 21)
        Me.txtarea.TabIndex = 2
        '
        'txtcity
        '
        Me.txtcity.AllowSelectNone = True
        Me.txtcity.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtcity.FreeEdit = False
        Me.txtcity.IsListLoaded = False
        Me.txtcity.Location = New System.Drawing.Point(10, 91)
        Me.txtcity.Name = "txtcity"
        Me.txtcity.Size = New System.Drawing.Size(242, 21)
        Me.txtcity.TabIndex = 1
        '
        'lblctype
        '
        Me.lblctype.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblctype.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblctype.ForeColor = System.Drawing.Color.White
        Me.lblctype.Location = New System.Drawing.Point(10, 155)
        Me.lblctype.Name = "lblctype"
        Me.lblctype.Size = New System.Drawing.Size(245, 16)
        Me.lblctype.TabIndex = 40
        Me.lblctype.Text = "تقسيم العميــل"
        '
        'lblarea
        '
        Me.lblarea.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblarea.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblarea.ForeColor = System.Drawing.Color.White
        Me.lblarea.Location = New System.Drawing.Point(10, 115)
        Me.lblarea.Name = "lblarea"
        Me.lblarea.Size = New System.Drawing.Size(245, 16)
        Me.lblarea.TabIndex = 39
        Me.lblarea.Text = "يتبع منطقه"
        '
        'lblcity
        '
        Me.lblcity.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcity.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblcity.ForeColor = System.Drawing.Color.White
        Me.lblcity.Location = New System.Drawing.Point(10, 75)
        Me.lblcity.Name = "lblcity"
        Me.lblcity.Size = New System.Drawing.Size(245, 16)
        Me.lblcity.TabIndex = 38
        Me.lblcity.Text = "يتبع محافظة"
        '
        'lblsalesman
        '
        Me.lblsalesman.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblsalesman.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblsalesman.ForeColor = System.Drawing.Color.White
        Me.lblsalesman.Location = New System.Drawing.Point(10, 195)
        Me.lblsalesman.Name = "lblsalesman"
        Me.lblsalesman.Size = New System.Drawing.Size(245, 16)
        Me.lblsalesman.TabIndex = 44
        Me.lblsalesman.Text = "موظف المبيعات"
        '
        'GroupCreditFacilities
        '
        Me.GroupCreditFacilities.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.GroupCreditFacilities.Controls.Add(Me.PanelCredit)
        Me.GroupCreditFacilities.Controls.Add(Me.chkpaymenttype_Credit)
        Me.GroupCreditFacilities.Controls.Add(Me.chkpaymenttype_Cash)
        Me.GroupCreditFacilities.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.GroupCreditFacilities.ForeColor = System.Drawing.Color.White
        Me.GroupCreditFacilities.Location = New System.Drawing.Point(8, 316)
        Me.GroupCreditFacilities.Name = "GroupCreditFacilities"
        Me.GroupCreditFacilities.Size = New System.Drawing.Size(350, 79)
        Me.GroupCreditFacilities.TabIndex = 12
        Me.GroupCreditFacilities.TabStop = False
        Me.GroupCreditFacilities.Text = "حسابات الأجل للعميل"
        '
        'PanelCredit
        '
        Me.PanelCredit.Controls.Add(Me.txtfreedays)
        Me.PanelCredit.Controls.Add(Me.lbldays)
        Me.PanelCredit.Controls.Add(Me.txtclimit)
        Me.PanelCredit.Controls.Add(Me.LblPayWithinDays)
        Me.PanelCredit.Controls.Add(Me.lblcreditlimit)
        Me.PanelCredit.Location = New System.Drawing.Point(6, 17)
        Me.PanelCredit.Name = "PanelCredit"
        Me.PanelCredit.Size = New System.Drawing.Size(246, 57)
        Me.PanelCredit.TabIndex = 57
        Me.PanelCredit.Visible = False
        '
        'txtfreedays
        '
        Me.txtfreedays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtfreedays.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.txtfreedays.Location = New System.Drawing.Point(50, 28)
        Me.txtfreedays.MaxLength = 3
        Me.txtfreedays.MaxValue = CType(0, Long)
        Me.txtfreedays.MinValue = CType(0, Long)
        Me.txtfreedays.Name = "txtfreedays"
        Me.txtfreedays.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtfreedays.Size = New System.Drawing.Size(99, 20)
        Me.txtfreedays.TabIndex = 54
        Me.txtfreedays.Text = "0"
        '
        'lbldays
        '
        Me.lbldays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbldays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbldays.ForeColor = System.Drawing.Color.White
        Me.lbldays.Location = New System.Drawing.Point(6, 31)
        Me.lbldays.Name = "lbldays"
        Me.lbldays.Size = New System.Drawing.Size(39, 13)
        Me.lbldays.TabIndex = 53
        Me.lbldays.Text = "يوم"
        '
        'txtclimit
        '
        Me.txtclimit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtclimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtclimit.FormatString = "0.00"
        Me.txtclimit.Location = New System.Drawing.Point(154, 27)
        Me.txtclimit.MaxLength = 18
        Me.txtclimit.MaxValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtclimit.MinValue = New Decimal(New Integer() {0, 0, 0, 0})
        Me.txtclimit.Name = "txtclimit"
        Me.txtclimit.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.txtclimit.Size = New System.Drawing.Size(82, 21)
        Me.txtclimit.TabIndex = 49
        Me.txtclimit.Text = "0.00"
        '
        'LblPayWithinDays
        '
        Me.LblPayWithinDays.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.LblPayWithinDays.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.LblPayWithinDays.ForeColor = System.Drawing.Color.White
        Me.LblPayWithinDays.Location = New System.Drawing.Point(6, 11)
        Me.LblPayWithinDays.Name = "LblPayWithinDays"
        Me.LblPayWithinDays.Size = New System.Drawing.Size(143, 13)
        Me.LblPayWithinDays.TabIndex = 52
        Me.LblPayWithinDays.Text = "سداد الفاتورة خلال "
        '
        'lblcreditlimit
        '
        Me.lblcreditlimit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcreditlimit.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblcreditlimit.ForeColor = System.Drawing.Color.White
        Me.lblcreditlimit.Location = New System.Drawing.Point(154, 11)
        Me.lblcreditlimit.Name = "lblcreditlimit"
        Me.lblcreditlimit.Size = New System.Drawing.Size(81, 13)
        Me.lblcreditlimit.TabIndex = 50
        Me.lblcreditlimit.Text = "الحد الإئتمانى"
        '
        'chkpaymenttype_Credit
        '
        Me.chkpaymenttype_Credit.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkpaymenttype_Credit.Location = New System.Drawing.Point(248, 51)
        Me.chkpaymenttype_Credit.Name = "chkpaymenttype_Credit"
        Me.chkpaymenttype_Credit.Size = New System.Drawing.Size(97, 17)
        Me.chkpaymenttype_Credit.TabIndex = 56
        Me.chkpaymenttype_Credit.Text = "حساب أجل"
        Me.chkpaymenttype_Credit.UseVisualStyleBackColor = False
        '
        'chkpaymenttype_Cash
        '
        Me.chkpaymenttype_Cash.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.chkpaymenttype_Cash.Checked = True
        Me.chkpaymenttype_Cash.Location = New System.Drawing.Point(248, 28)
        Me.chkpaymenttype_Cash.Name = "chkpaymenttype_Cash"
        Me.chkpaymenttype_Cash.Size = New System.Drawing.Size(97, 17)
        Me.chkpaymenttype_Cash.TabIndex = 55
        Me.chkpaymenttype_Cash.TabStop = True
        Me.chkpaymenttype_Cash.Text = "حساب نقدى"
        Me.chkpaymenttype_Cash.UseVisualStyleBackColor = False
        '
        'ChkAddToRoute
        '
        Me.ChkAddToRoute.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.ChkAddToRoute.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.ChkAddToRoute.Location = New System.Drawing.Point(469, 406)
        Me.ChkAddToRoute.Name = "ChkAddToRoute"
        Me.ChkAddToRoute.Size = New System.Drawing.Size(239, 17)
        Me.ChkAddToRoute.TabIndex = 13
        Me.ChkAddToRoute.Text = "إضافة العميل على خط سير عند التسجيل"
        Me.ChkAddToRoute.UseVisualStyleBackColor = False
        '
        'txtroute
        '
        Me.txtroute.AllowSelectNone = True
        Me.txtroute.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtroute.Enabled = False
        Me.txtroute.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.txtroute.FreeEdit = False
        Me.txtroute.IsListLoaded = False
        Me.txtroute.Location = New System.Drawing.Point(8, 404)
        Me.txtroute.Name = "txtroute"
        Me.txtroute.Size = New System.Drawing.Size(457, 21)
        Me.txtroute.TabIndex = 14
        Me.txtroute.Tag = "save"
        '
        'lblaccountingcode
        '
        Me.lblaccountingcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblaccountingcode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblaccountingcode.ForeColor = System.Drawing.Color.White
        Me.lblaccountingcode.Location = New System.Drawing.Point(282, 113)
        Me.lblaccountingcode.Name = "lblaccountingcode"
        Me.lblaccountingcode.Size = New System.Drawing.Size(143, 13)
        Me.lblaccountingcode.TabIndex = 100
        Me.lblaccountingcode.Text = "الكود المحاسبى"
        '
        'TxtAccCode
        '
        Me.TxtAccCode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TxtAccCode.Font = New System.Drawing.Font("Tahoma", 8.0!)
        Me.TxtAccCode.Location = New System.Drawing.Point(282, 129)
        Me.TxtAccCode.MaxLength = 9
        Me.TxtAccCode.MaxValue = CType(0, Long)
        Me.TxtAccCode.MinValue = CType(0, Long)
        Me.TxtAccCode.Name = "TxtAccCode"
        Me.TxtAccCode.RightToLeft = System.Windows.Forms.RightToLeft.Yes
        Me.TxtAccCode.Size = New System.Drawing.Size(140, 20)
        Me.TxtAccCode.TabIndex = 3
        Me.TxtAccCode.Text = "0"
        '
        'lblmanualcode
        '
        Me.lblmanualcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblmanualcode.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblmanualcode.ForeColor = System.Drawing.Color.White
        Me.lblmanualcode.Location = New System.Drawing.Point(282, 69)
        Me.lblmanualcode.Name = "lblmanualcode"
        Me.lblmanualcode.Size = New System.Drawing.Size(143, 13)
        Me.lblmanualcode.TabIndex = 102
        Me.lblmanualcode.Text = "كود البحث اليدوى"
        '
        'txtmanualcode
        '
        Me.txtmanualcode.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtmanualcode.Location = New System.Drawing.Point(282, 85)
        Me.txtmanualcode.MaxLength = 50
        Me.txtmanualcode.Name = "txtmanualcode"
        Me.txtmanualcode.Size = New System.Drawing.Size(140, 21)
        Me.txtmanualcode.TabIndex = 1
        '
        'txtcommercialNo
        '
        Me.txtcommercialNo.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txtcommercialNo.Location = New System.Drawing.Point(282, 289)
        Me.txtcommercialNo.MaxLength = 100
        Me.txtcommercialNo.Name = "txtcommercialNo"
        Me.txtcommercialNo.Size = New System.Drawing.Size(141, 21)
        Me.txtcommercialNo.TabIndex = 10
        '
        'txttaxesno
        '
        Me.txttaxesno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.txttaxesno.Location = New System.Drawing.Point(429, 289)
        Me.txttaxesno.MaxLength = 100
        Me.txttaxesno.Name = "txttaxesno"
        Me.txttaxesno.Size = New System.Drawing.Size(280, 21)
        Me.txttaxesno.TabIndex = 9
        '
        'lblcommercialno
        '
        Me.lblcommercialno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lblcommercialno.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lblcommercialno.ForeColor = System.Drawing.Color.White
        Me.lblcommercialno.Location = New System.Drawing.Point(282, 273)
        Me.lblcommercialno.Name = "lblcommercialno"
        Me.lblcommercialno.Size = New System.Drawing.Size(143, 13)
        Me.lblcommercialno.TabIndex = 106
        Me.lblcommercialno.Text = "سجل تجارى"
        '
        'lbltaxesno
        '
        Me.lbltaxesno.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lbltaxesno.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(178, Byte))
        Me.lbltaxesno.ForeColor = System.Drawing.Color.White
        Me.lbltaxesno.Location = New System.Drawing.Point(427, 273)
        Me.lbltaxesno.Name = "lbltaxesno"
        Me.lbltaxesno.Size = New System.Drawing.Size(284, 13)
        Me.lbltaxesno.TabIndex = 105
        Me.lbltaxesno.Text = "بطاقة ضريبية"
        '
        'AddClient
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.BackColor = System.Drawing.Color.SteelBlue
        Me.ClientSize = New System.Drawing.Size(717, 476)
        Me.Controls.Add(Me.txtcommercialNo)
        Me.Controls.Add(Me.txttaxesno)
        Me.Controls.Add(Me.txtmanualcode)
        Me.Controls.Add(Me.lblmanualcode)
        Me.Controls.Add(Me.TxtAccCode)
        Me.Controls.Add(Me.txtroute)
        Me.Controls.Add(Me.ChkAddToRoute)
        Me.Controls.Add(Me.GroupClassification)
        Me.Controls.Add(Me.GroupCreditFacilities)
        Me.Controls.Add(Me.GroupStartingBalance)
        Me.Controls.Add(Me.txtperson)
        Me.Controls.Add(Me.txtmobile)
        Me.Controls.Add(Me.txtfax)
        Me.Controls.Add(Me.txtphone)
        Me.Controls.Add(Me.txtaddress)
        Me.Controls.Add(Me.txtname)
        Me.Controls.Add(Me.lblmobile)
        Me.Controls.Add(Me.lblfax)
        Me.Controls.Add(Me.lblaccountingcode)
        Me.Controls.Add(Me.lbltaxesno)
        Me.Controls.Add(Me.lblcontactperson)
        Me.Controls.Add(Me.lbladdress)
        Me.Controls.Add(Me.lblname)
        Me.Controls.Add(Me.lblphone)
        Me.Controls.Add(Me.lblcommercialno)
        Me.Name = "AddClient"
        Me.Controls.SetChildIndex(Me.lblcommercialno, 0)
        Me.Controls.SetChildIndex(Me.lblphone, 0)
        Me.Controls.SetChildIndex(Me.lblname, 0)
        Me.Controls.SetChildIndex(Me.lbladdress, 0)
        Me.Controls.SetChildIndex(Me.lblcontactperson, 0)
        Me.Controls.SetChildIndex(Me.lbltaxesno, 0)
        Me.Controls.SetChildIndex(Me.lblaccountingcode, 0)
        Me.Controls.SetChildIndex(Me.lblfax, 0)
        Me.Controls.SetChildIndex(Me.lblmobile, 0)
        Me.Controls.SetChildIndex(Me.BaseBottomPanel, 0)
        Me.Controls.SetChildIndex(Me.BaseTopPanel, 0)
        Me.Controls.SetChildIndex(Me.txtname, 0)
        Me.Controls.SetChildIndex(Me.txtaddress, 0)
        Me.Controls.SetChildIndex(Me.txtphone, 0)
        Me.Controls.SetChildIndex(Me.txtfax, 0)
        Me.Controls.SetChildIndex(Me.txtmobile, 0)
        Me.Controls.SetChildIndex(Me.txtperson, 0)
        Me.Controls.SetChildIndex(Me.GroupStartingBalance, 0)
        Me.Controls.SetChildIndex(Me.GroupCreditFacilities, 0)
        Me.Controls.SetChildIndex(Me.GroupClassification, 0)
        Me.Controls.SetChildIndex(Me.ChkAddToRoute, 0)
        Me.Controls.SetChildIndex(Me.txtroute, 0)
        Me.Controls.SetChildIndex(Me.TxtAccCode, 0)
        Me.Controls.SetChildIndex(Me.lblmanualcode, 0)
        Me.Controls.SetChildIndex(Me.txtmanualcode, 0)
        Me.Controls.SetChildIndex(Me.txttaxesno, 0)
        Me.Controls.SetChildIndex(Me.txtcommercialNo, 0)
        Me.BaseTopPanel.ResumeLayout(False)
        Me.GroupStartingBalance.ResumeLayout(False)
        Me.GroupStartingBalance.PerformLayout()
        Me.GroupClassification.ResumeLayout(False)
        Me.GroupCreditFacilities.ResumeLayout(False)
        Me.PanelCredit.ResumeLayout(False)
        Me.PanelCredit.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

End Class
