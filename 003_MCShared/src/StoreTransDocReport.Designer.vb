Partial Class StoreTransDocReport
    ''' <summary>
    ''' Required method for telerik Reporting designer support - do not modify
    ''' the contents of this method with the code editor.
    ''' </summary>
    Private Sub InitializeComponent()
        Dim optionsDescriptionStyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim optionsNameStyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim titleStyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim styleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Me.pageHeader = New Telerik.Reporting.PageHeaderSection()
        Me.LogoImage = New Telerik.Reporting.PictureBox()
        Me.Panel2 = New Telerik.Reporting.Panel()
        Me.txtdocnameenglish = New Telerik.Reporting.TextBox()
        Me.txtdocnamearabic = New Telerik.Reporting.TextBox()
        Me.txtheadername = New Telerik.Reporting.TextBox()
        Me.Panel1 = New Telerik.Reporting.Panel()
        Me.TextBox4 = New Telerik.Reporting.TextBox()
        Me.txtdate = New Telerik.Reporting.TextBox()
        Me.TextBox6 = New Telerik.Reporting.TextBox()
        Me.txtsidenamelabel = New Telerik.Reporting.TextBox()
        Me.txtsidename = New Telerik.Reporting.TextBox()
        Me.TextBox9 = New Telerik.Reporting.TextBox()
        Me.TextBox11 = New Telerik.Reporting.TextBox()
        Me.TextBox12 = New Telerik.Reporting.TextBox()
        Me.TextBox16 = New Telerik.Reporting.TextBox()
        Me.TextBox14 = New Telerik.Reporting.TextBox()
        Me.txtaddress = New Telerik.Reporting.TextBox()
        Me.txtphone = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.TextBox3 = New Telerik.Reporting.TextBox()
        Me.txtunit = New Telerik.Reporting.TextBox()
        Me.txtpartno = New Telerik.Reporting.TextBox()
        Me.txtqty = New Telerik.Reporting.TextBox()
        Me.txtweight = New Telerik.Reporting.TextBox()
        Me.txtcode = New Telerik.Reporting.TextBox()
        Me.txtdescription = New Telerik.Reporting.TextBox()
        Me.ReportFooterSection = New Telerik.Reporting.ReportFooterSection()
        Me.ReportFooterImg = New Telerik.Reporting.PictureBox()
        Me.PageFooterSection = New Telerik.Reporting.PageFooterSection()
        Me.PageFooterImage = New Telerik.Reporting.PictureBox()
        Me.currentTimeTextBox = New Telerik.Reporting.TextBox()
        Me.pageInfoTextBox = New Telerik.Reporting.TextBox()
        Me.Group1 = New Telerik.Reporting.Group()
        Me.GroupFooterSection1 = New Telerik.Reporting.GroupFooterSection()
        Me.Spacer = New Telerik.Reporting.TextBox()
        Me.txttotalweight = New Telerik.Reporting.TextBox()
        Me.GroupHeaderSection1 = New Telerik.Reporting.GroupHeaderSection()
        Me.TextBox2 = New Telerik.Reporting.TextBox()
        Me.lblunit = New Telerik.Reporting.TextBox()
        Me.lblqty = New Telerik.Reporting.TextBox()
        Me.lblpartno = New Telerik.Reporting.TextBox()
        Me.lblweight = New Telerik.Reporting.TextBox()
        Me.lblcode = New Telerik.Reporting.TextBox()
        Me.LBLDescription = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'pageHeader
        '
        Me.pageHeader.Height = New Telerik.Reporting.Drawing.Unit(5.4392180442810059R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.pageHeader.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.LogoImage, Me.Panel2, Me.Panel1})
        Me.pageHeader.Name = "pageHeader"
        '
        'LogoImage
        '
        Me.LogoImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.LogoImage.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.LogoImage.Name = "piclogo"
        Me.LogoImage.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.986625671386719R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.71143984794616699R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.LogoImage.Sizing = Telerik.Reporting.Drawing.ImageSizeMode.Stretch
        Me.LogoImage.Style.Font.Bold = False
        Me.LogoImage.Style.Font.Italic = False
        Me.LogoImage.Style.Font.Strikeout = False
        Me.LogoImage.Style.Font.Underline = False
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel2.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtdocnameenglish, Me.txtdocnamearabic, Me.txtheadername})
        Me.Panel2.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2800944447517395R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.986625671386719R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'txtdocnameenglish
        '
        Me.txtdocnameenglish.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtdocnameenglish.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdocnameenglish.Name = "txtdocnameenglish"
        Me.txtdocnameenglish.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5143783092498779R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdocnameenglish.Style.Color = System.Drawing.Color.Black
        Me.txtdocnameenglish.Style.Font.Bold = True
        Me.txtdocnameenglish.Style.Font.Italic = False
        Me.txtdocnameenglish.Style.Font.Name = "Verdana"
        Me.txtdocnameenglish.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdocnameenglish.Style.Font.Strikeout = False
        Me.txtdocnameenglish.Style.Font.Underline = False
        Me.txtdocnameenglish.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtdocnameenglish.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtdocnameenglish.Value = "Delivery Note"
        '
        'txtdocnamearabic
        '
        Me.txtdocnamearabic.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtdocnamearabic.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.411491394042969R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdocnamearabic.Name = "txtdocnamearabic"
        Me.txtdocnamearabic.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5751328468322754R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdocnamearabic.Style.Color = System.Drawing.Color.Black
        Me.txtdocnamearabic.Style.Font.Bold = True
        Me.txtdocnamearabic.Style.Font.Italic = False
        Me.txtdocnamearabic.Style.Font.Name = "Tahoma"
        Me.txtdocnamearabic.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdocnamearabic.Style.Font.Strikeout = False
        Me.txtdocnamearabic.Style.Font.Underline = False
        Me.txtdocnamearabic.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtdocnamearabic.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtdocnamearabic.Value = "إيصال تسليم بضاعة"
        '
        'txtheadername
        '
        Me.txtheadername.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtheadername.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.3836135864257812R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtheadername.Name = "txtheadername"
        Me.txtheadername.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.897113800048828R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtheadername.Style.Color = System.Drawing.Color.Black
        Me.txtheadername.Style.Font.Bold = True
        Me.txtheadername.Style.Font.Italic = False
        Me.txtheadername.Style.Font.Name = "Arial"
        Me.txtheadername.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtheadername.Style.Font.Strikeout = False
        Me.txtheadername.Style.Font.Underline = False
        Me.txtheadername.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txtheadername.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox4, Me.txtdate, Me.TextBox6, Me.txtsidenamelabel, Me.txtsidename, Me.TextBox9, Me.TextBox11, Me.TextBox12, Me.TextBox16, Me.TextBox14, Me.txtaddress, Me.txtphone})
        Me.Panel1.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.6655111312866211R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.986625671386719R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(3.4529101848602295R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.Panel1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.Panel1.Style.Font.Bold = False
        Me.Panel1.Style.Font.Italic = False
        Me.Panel1.Style.Font.Strikeout = False
        Me.Panel1.Style.Font.Underline = False
        Me.Panel1.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.Panel1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Top
        '
        'TextBox4
        '
        Me.TextBox4.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.47938171029090881R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.29999992251396179R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.3735454082489014R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox4.Style.Font.Bold = True
        Me.TextBox4.Style.Font.Italic = False
        Me.TextBox4.Style.Font.Name = "Verdana"
        Me.TextBox4.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox4.Style.Font.Strikeout = False
        Me.TextBox4.Style.Font.Underline = False
        Me.TextBox4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox4.Value = "Date :"
        '
        'txtdate
        '
        Me.txtdate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.9060373306274414R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.29999992251396179R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdate.Name = "txtdate"
        Me.txtdate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.908795356750488R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdate.Style.Font.Bold = False
        Me.txtdate.Style.Font.Italic = False
        Me.txtdate.Style.Font.Name = "Tahoma"
        Me.txtdate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdate.Style.Font.Strikeout = False
        Me.txtdate.Style.Font.Underline = False
        Me.txtdate.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtdate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'TextBox6
        '
        Me.TextBox6.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.867942810058594R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.29999992251396179R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.6997001171112061R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox6.Style.Font.Bold = True
        Me.TextBox6.Style.Font.Italic = False
        Me.TextBox6.Style.Font.Name = "Tahoma"
        Me.TextBox6.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox6.Style.Font.Strikeout = False
        Me.TextBox6.Style.Font.Underline = False
        Me.TextBox6.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox6.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox6.Value = "التاريخ"
        '
        'txtsidenamelabel
        '
        Me.txtsidenamelabel.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.867942810058594R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.0306221246719361R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidenamelabel.Name = "txtsidenamelabel"
        Me.txtsidenamelabel.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.6997001171112061R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidenamelabel.Style.Font.Bold = True
        Me.txtsidenamelabel.Style.Font.Italic = False
        Me.txtsidenamelabel.Style.Font.Name = "Tahoma"
        Me.txtsidenamelabel.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtsidenamelabel.Style.Font.Strikeout = False
        Me.txtsidenamelabel.Style.Font.Underline = False
        Me.txtsidenamelabel.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtsidenamelabel.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtsidenamelabel.Value = "الإســـــم"
        '
        'txtsidename
        '
        Me.txtsidename.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.9060373306274414R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.0306221246719361R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidename.Name = "txtsidename"
        Me.txtsidename.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.908795356750488R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidename.Style.Font.Bold = False
        Me.txtsidename.Style.Font.Italic = False
        Me.txtsidename.Style.Font.Name = "Tahoma"
        Me.txtsidename.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtsidename.Style.Font.Strikeout = False
        Me.txtsidename.Style.Font.Underline = False
        Me.txtsidename.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtsidename.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'TextBox9
        '
        Me.TextBox9.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.47938171029090881R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.0306221246719361R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.3735454082489014R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox9.Style.Font.Bold = True
        Me.TextBox9.Style.Font.Italic = False
        Me.TextBox9.Style.Font.Name = "Verdana"
        Me.TextBox9.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox9.Style.Font.Strikeout = False
        Me.TextBox9.Style.Font.Underline = False
        Me.TextBox9.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox9.Value = "Name :"
        '
        'TextBox11
        '
        Me.TextBox11.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.867942810058594R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.4918668270111084R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.6997003555297852R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox11.Style.Font.Bold = True
        Me.TextBox11.Style.Font.Italic = False
        Me.TextBox11.Style.Font.Name = "Tahoma"
        Me.TextBox11.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox11.Style.Font.Strikeout = False
        Me.TextBox11.Style.Font.Underline = False
        Me.TextBox11.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox11.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox11.Value = "تليفون وفاكس"
        '
        'TextBox12
        '
        Me.TextBox12.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.867942810058594R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.7612445354461669R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.6997001171112061R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox12.Style.Font.Bold = True
        Me.TextBox12.Style.Font.Italic = False
        Me.TextBox12.Style.Font.Name = "Tahoma"
        Me.TextBox12.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox12.Style.Font.Strikeout = False
        Me.TextBox12.Style.Font.Underline = False
        Me.TextBox12.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox12.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox12.Value = "العنوان"
        '
        'TextBox16
        '
        Me.TextBox16.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.47938147187232971R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.4918668270111084R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.3735454082489014R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox16.Style.Font.Bold = True
        Me.TextBox16.Style.Font.Italic = False
        Me.TextBox16.Style.Font.Name = "Verdana"
        Me.TextBox16.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox16.Style.Font.Strikeout = False
        Me.TextBox16.Style.Font.Underline = False
        Me.TextBox16.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox16.Value = "Tel & Fax :"
        '
        'TextBox14
        '
        Me.TextBox14.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.47938185930252075R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.7612445354461669R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.3735454082489014R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox14.Style.Font.Bold = True
        Me.TextBox14.Style.Font.Italic = False
        Me.TextBox14.Style.Font.Name = "Verdana"
        Me.TextBox14.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox14.Style.Font.Strikeout = False
        Me.TextBox14.Style.Font.Underline = False
        Me.TextBox14.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox14.Value = "Address :"
        '
        'txtaddress
        '
        Me.txtaddress.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.9060378074645996R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.7612445354461669R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtaddress.Name = "txtaddress"
        Me.txtaddress.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.908795356750488R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtaddress.Style.Font.Bold = False
        Me.txtaddress.Style.Font.Italic = False
        Me.txtaddress.Style.Font.Name = "Tahoma"
        Me.txtaddress.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtaddress.Style.Font.Strikeout = False
        Me.txtaddress.Style.Font.Underline = False
        Me.txtaddress.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtaddress.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'txtphone
        '
        Me.txtphone.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.9060378074645996R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.4918668270111084R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtphone.Name = "txtphone"
        Me.txtphone.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.908795356750488R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.59999984502792358R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtphone.Style.Font.Bold = False
        Me.txtphone.Style.Font.Italic = False
        Me.txtphone.Style.Font.Name = "Tahoma"
        Me.txtphone.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtphone.Style.Font.Strikeout = False
        Me.txtphone.Style.Font.Underline = False
        Me.txtphone.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtphone.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'detail
        '
        Me.detail.Height = New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox3, Me.txtunit, Me.txtpartno, Me.txtqty, Me.txtweight, Me.txtcode, Me.txtdescription})
        Me.detail.Name = "detail"
        '
        'TextBox3
        '
        Me.TextBox3.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox3.Format = "{0}"
        Me.TextBox3.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(19.177644729614258R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.80897998809814453R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox3.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox3.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox3.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox3.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox3.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox3.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox3.Style.Font.Bold = False
        Me.TextBox3.Style.Font.Italic = False
        Me.TextBox3.Style.Font.Name = "Tahoma"
        Me.TextBox3.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox3.Style.Font.Strikeout = False
        Me.TextBox3.Style.Font.Underline = False
        Me.TextBox3.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.TextBox3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox3.Style.Visible = True
        Me.TextBox3.Value = "= RowNumber()"
        '
        'txtunit
        '
        Me.txtunit.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtunit.Format = "{0:#.00}"
        Me.txtunit.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtunit.Name = "txtunit"
        Me.txtunit.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9999994039535522R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtunit.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtunit.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtunit.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtunit.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtunit.Style.Font.Bold = False
        Me.txtunit.Style.Font.Italic = False
        Me.txtunit.Style.Font.Name = "Tahoma"
        Me.txtunit.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtunit.Style.Font.Strikeout = False
        Me.txtunit.Style.Font.Underline = False
        Me.txtunit.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtunit.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtunit.Value = "=unit"
        '
        'txtpartno
        '
        Me.txtpartno.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtpartno.Format = "{0:#.00}"
        Me.txtpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(15.352417945861816R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtpartno.Name = "txtpartno"
        Me.txtpartno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.8252274990081787R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtpartno.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.txtpartno.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtpartno.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtpartno.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.txtpartno.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtpartno.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtpartno.Style.Font.Bold = False
        Me.txtpartno.Style.Font.Italic = False
        Me.txtpartno.Style.Font.Name = "Tahoma"
        Me.txtpartno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtpartno.Style.Font.Strikeout = False
        Me.txtpartno.Style.Font.Underline = False
        Me.txtpartno.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtpartno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtpartno.Style.Visible = True
        '
        'txtqty
        '
        Me.txtqty.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtqty.Format = "{0:#.00}"
        Me.txtqty.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.78740137815475464R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtqty.Name = "txtqty"
        Me.txtqty.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9999994039535522R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtqty.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtqty.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtqty.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtqty.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtqty.Style.Font.Bold = False
        Me.txtqty.Style.Font.Italic = False
        Me.txtqty.Style.Font.Name = "Tahoma"
        Me.txtqty.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtqty.Style.Font.Strikeout = False
        Me.txtqty.Style.Font.Underline = False
        Me.txtqty.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtqty.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtqty.Value = "=qty"
        '
        'txtweight
        '
        Me.txtweight.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtweight.Format = "{0:N3}"
        Me.txtweight.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.5748027563095093R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtweight.Name = "txtweight"
        Me.txtweight.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.4077079296112061R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtweight.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtweight.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtweight.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtweight.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtweight.Style.Font.Bold = False
        Me.txtweight.Style.Font.Italic = False
        Me.txtweight.Style.Font.Name = "Tahoma"
        Me.txtweight.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtweight.Style.Font.Strikeout = False
        Me.txtweight.Style.Font.Underline = False
        Me.txtweight.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtweight.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtweight.Style.Visible = False
        Me.txtweight.Value = ""
        '
        'txtcode
        '
        Me.txtcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtcode.Format = "{0:#.00}"
        Me.txtcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(11.527189254760742R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcode.Name = "txtcode"
        Me.txtcode.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.8252274990081787R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcode.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.txtcode.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtcode.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtcode.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.txtcode.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtcode.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtcode.Style.Font.Bold = False
        Me.txtcode.Style.Font.Italic = False
        Me.txtcode.Style.Font.Name = "Tahoma"
        Me.txtcode.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtcode.Style.Font.Strikeout = False
        Me.txtcode.Style.Font.Underline = False
        Me.txtcode.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtcode.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtcode.Style.Visible = True
        Me.txtcode.Value = "=code"
        '
        'txtdescription
        '
        Me.txtdescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtdescription.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.522719144821167R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdescription.Name = "txtdescription"
        Me.txtdescription.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.11948299407959R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.89708757400512695R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdescription.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txtdescription.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.txtdescription.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtdescription.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtdescription.Style.Font.Bold = False
        Me.txtdescription.Style.Font.Italic = False
        Me.txtdescription.Style.Font.Name = "Tahoma"
        Me.txtdescription.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdescription.Style.Font.Strikeout = False
        Me.txtdescription.Style.Font.Underline = False
        Me.txtdescription.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txtdescription.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtdescription.Value = "=itemname"
        '
        'ReportFooterSection
        '
        Me.ReportFooterSection.Height = New Telerik.Reporting.Drawing.Unit(0.63207483291625977R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.ReportFooterSection.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.ReportFooterImg})
        Me.ReportFooterSection.Name = "ReportFooterSection"
        '
        'ReportFooterImg
        '
        Me.ReportFooterImg.Dock = System.Windows.Forms.DockStyle.Top
        Me.ReportFooterImg.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.ReportFooterImg.Name = "ReportFooterImg"
        Me.ReportFooterImg.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.986625671386719R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.63207477331161499R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.ReportFooterImg.Sizing = Telerik.Reporting.Drawing.ImageSizeMode.Stretch
        Me.ReportFooterImg.Style.Font.Bold = False
        Me.ReportFooterImg.Style.Font.Italic = False
        Me.ReportFooterImg.Style.Font.Strikeout = False
        Me.ReportFooterImg.Style.Font.Underline = False
        '
        'PageFooterSection
        '
        Me.PageFooterSection.Height = New Telerik.Reporting.Drawing.Unit(1.1557555198669434R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageFooterSection.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.PageFooterImage, Me.currentTimeTextBox, Me.pageInfoTextBox})
        Me.PageFooterSection.Name = "PageFooterSection"
        '
        'PageFooterImage
        '
        Me.PageFooterImage.Dock = System.Windows.Forms.DockStyle.Top
        Me.PageFooterImage.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.PageFooterImage.Name = "PageFooterImage"
        Me.PageFooterImage.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.986625671386719R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.68498480319976807R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.PageFooterImage.Sizing = Telerik.Reporting.Drawing.ImageSizeMode.Stretch
        Me.PageFooterImage.Style.Font.Bold = False
        Me.PageFooterImage.Style.Font.Italic = False
        Me.PageFooterImage.Style.Font.Strikeout = False
        Me.PageFooterImage.Style.Font.Underline = False
        '
        'currentTimeTextBox
        '
        Me.currentTimeTextBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.currentTimeTextBox.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.26967906951904297R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.currentTimeTextBox.Name = "currentTimeTextBox"
        Me.currentTimeTextBox.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.075000047683716R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.47077065706253052R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.currentTimeTextBox.Style.Font.Bold = False
        Me.currentTimeTextBox.Style.Font.Italic = False
        Me.currentTimeTextBox.Style.Font.Name = "Verdana"
        Me.currentTimeTextBox.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.currentTimeTextBox.Style.Font.Strikeout = False
        Me.currentTimeTextBox.Style.Font.Underline = False
        Me.currentTimeTextBox.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0.10000000149011612R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.currentTimeTextBox.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.currentTimeTextBox.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.currentTimeTextBox.StyleName = "PageInfo"
        Me.currentTimeTextBox.Value = "=NOW()"
        '
        'pageInfoTextBox
        '
        Me.pageInfoTextBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.pageInfoTextBox.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(14.109616279602051R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.68498480319976807R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.pageInfoTextBox.Name = "pageInfoTextBox"
        Me.pageInfoTextBox.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.3137829303741455R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.47077065706253052R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.pageInfoTextBox.Style.Color = System.Drawing.Color.Black
        Me.pageInfoTextBox.Style.Font.Bold = False
        Me.pageInfoTextBox.Style.Font.Italic = False
        Me.pageInfoTextBox.Style.Font.Name = "Verdana"
        Me.pageInfoTextBox.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.pageInfoTextBox.Style.Font.Strikeout = False
        Me.pageInfoTextBox.Style.Font.Underline = False
        Me.pageInfoTextBox.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.10000000149011612R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.pageInfoTextBox.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.pageInfoTextBox.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.pageInfoTextBox.StyleName = "PageInfo"
        Me.pageInfoTextBox.Value = "=PageNumber + ' \ ' + PageCount"
        '
        'Group1
        '
        Me.Group1.GroupFooter = Me.GroupFooterSection1
        Me.Group1.GroupHeader = Me.GroupHeaderSection1
        Me.Group1.Name = "Group1"
        '
        'GroupFooterSection1
        '
        Me.GroupFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(0.2800194323062897R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Spacer, Me.txttotalweight})
        Me.GroupFooterSection1.Name = "GroupFooterSection1"
        Me.GroupFooterSection1.Style.Visible = True
        '
        'Spacer
        '
        Me.Spacer.Dock = System.Windows.Forms.DockStyle.Left
        Me.Spacer.Format = "{0:N3}"
        Me.Spacer.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Spacer.Name = "Spacer"
        Me.Spacer.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.999999761581421R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.2800194323062897R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Spacer.Value = ""
        '
        'txttotalweight
        '
        Me.txttotalweight.Dock = System.Windows.Forms.DockStyle.Left
        Me.txttotalweight.Format = "{0:N3}"
        Me.txttotalweight.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.78740149736404419R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttotalweight.Name = "txttotalweight"
        Me.txttotalweight.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.4100000858306885R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.2800194323062897R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttotalweight.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.txttotalweight.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.txttotalweight.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txttotalweight.Style.BorderWidth.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txttotalweight.Style.Font.Bold = False
        Me.txttotalweight.Style.Font.Italic = False
        Me.txttotalweight.Style.Font.Name = "Tahoma"
        Me.txttotalweight.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txttotalweight.Style.Font.Strikeout = False
        Me.txttotalweight.Style.Font.Underline = False
        Me.txttotalweight.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.txttotalweight.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txttotalweight.Style.Visible = False
        Me.txttotalweight.Value = ""
        '
        'GroupHeaderSection1
        '
        Me.GroupHeaderSection1.Height = New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox2, Me.lblunit, Me.lblqty, Me.lblpartno, Me.lblweight, Me.lblcode, Me.LBLDescription})
        Me.GroupHeaderSection1.Name = "GroupHeaderSection1"
        '
        'TextBox2
        '
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox2.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(19.17764663696289R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.80897796154022217R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox2.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.TextBox2.Style.BorderColor.Left = System.Drawing.Color.Empty
        Me.TextBox2.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox2.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox2.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox2.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox2.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.None
        Me.TextBox2.Style.Font.Bold = True
        Me.TextBox2.Style.Font.Italic = False
        Me.TextBox2.Style.Font.Name = "Tahoma"
        Me.TextBox2.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox2.Style.Font.Strikeout = False
        Me.TextBox2.Style.Font.Underline = False
        Me.TextBox2.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox2.Style.Visible = True
        Me.TextBox2.Value = "م"
        '
        'lblunit
        '
        Me.lblunit.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblunit.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblunit.Name = "lblunit"
        Me.lblunit.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.999999761581421R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblunit.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.lblunit.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.lblunit.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lblunit.Style.Font.Bold = True
        Me.lblunit.Style.Font.Italic = False
        Me.lblunit.Style.Font.Name = "Tahoma"
        Me.lblunit.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblunit.Style.Font.Strikeout = False
        Me.lblunit.Style.Font.Underline = False
        Me.lblunit.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblunit.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblunit.Value = "الوحدة" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Unit"
        '
        'lblqty
        '
        Me.lblqty.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblqty.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.78740149736404419R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Name = "lblqty"
        Me.lblqty.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.999999761581421R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.lblqty.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.lblqty.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lblqty.Style.Font.Bold = True
        Me.lblqty.Style.Font.Italic = False
        Me.lblqty.Style.Font.Name = "Tahoma"
        Me.lblqty.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblqty.Style.Font.Strikeout = False
        Me.lblqty.Style.Font.Underline = False
        Me.lblqty.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblqty.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblqty.Value = "الكمية" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Qty"
        '
        'lblpartno
        '
        Me.lblpartno.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(15.3524169921875R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.lblpartno.Name = "lblpartno"
        Me.lblpartno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.8252279758453369R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblpartno.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.lblpartno.Style.BorderColor.Left = System.Drawing.Color.Empty
        Me.lblpartno.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.lblpartno.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.lblpartno.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lblpartno.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.lblpartno.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.None
        Me.lblpartno.Style.Font.Bold = True
        Me.lblpartno.Style.Font.Italic = False
        Me.lblpartno.Style.Font.Name = "Tahoma"
        Me.lblpartno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblpartno.Style.Font.Strikeout = False
        Me.lblpartno.Style.Font.Underline = False
        Me.lblpartno.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblpartno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblpartno.Style.Visible = True
        Me.lblpartno.Value = "Part no.    رقم القطعه"
        '
        'lblweight
        '
        Me.lblweight.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblweight.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.5748029947280884R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblweight.Name = "lblweight"
        Me.lblweight.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.407707452774048R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblweight.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.lblweight.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.lblweight.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.lblweight.Style.Font.Bold = True
        Me.lblweight.Style.Font.Italic = False
        Me.lblweight.Style.Font.Name = "Tahoma"
        Me.lblweight.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblweight.Style.Font.Strikeout = False
        Me.lblweight.Style.Font.Underline = False
        Me.lblweight.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblweight.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblweight.Style.Visible = False
        Me.lblweight.Value = "الوزن / كجم" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "weight/ Kg."
        '
        'lblcode
        '
        Me.lblcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(11.527189254760742R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.lblcode.Name = "lblcode"
        Me.lblcode.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.8252279758453369R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblcode.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.lblcode.Style.BorderColor.Left = System.Drawing.Color.Empty
        Me.lblcode.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.None
        Me.lblcode.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.lblcode.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lblcode.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.lblcode.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.None
        Me.lblcode.Style.Font.Bold = True
        Me.lblcode.Style.Font.Italic = False
        Me.lblcode.Style.Font.Name = "Tahoma"
        Me.lblcode.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblcode.Style.Font.Strikeout = False
        Me.lblcode.Style.Font.Underline = False
        Me.lblcode.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblcode.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblcode.Style.Visible = True
        Me.lblcode.Value = "كود الصنف"
        '
        'LBLDescription
        '
        Me.LBLDescription.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LBLDescription.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.5227193832397461R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.LBLDescription.Name = "lblitemname"
        Me.LBLDescription.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.119482040405273R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3958333432674408R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.LBLDescription.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.LBLDescription.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.LBLDescription.Style.BorderStyle.Right = Telerik.Reporting.Drawing.BorderType.None
        Me.LBLDescription.Style.Font.Bold = True
        Me.LBLDescription.Style.Font.Italic = False
        Me.LBLDescription.Style.Font.Name = "Tahoma"
        Me.LBLDescription.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.LBLDescription.Style.Font.Strikeout = False
        Me.LBLDescription.Style.Font.Underline = False
        Me.LBLDescription.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.LBLDescription.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.LBLDescription.Value = "Desciption                                                                                         البيــــــــــــــان"
        '
        'StoreTransDocReport
        '
        Me.Culture = New System.Globalization.CultureInfo("en-US")
        Me.Groups.AddRange(New Telerik.Reporting.Group() {Me.Group1})
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.GroupHeaderSection1, Me.GroupFooterSection1, Me.pageHeader, Me.detail, Me.ReportFooterSection, Me.PageFooterSection})
        Me.PageSettings.Landscape = False
        Me.PageSettings.Margins.Bottom = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Left = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Right = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Top = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.Style.BackgroundColor = System.Drawing.Color.White
        optionsDescriptionStyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Title")})
        optionsDescriptionStyleRule1.Style.Color = System.Drawing.Color.Black
        optionsDescriptionStyleRule1.Style.Font.Bold = True
        optionsDescriptionStyleRule1.Style.Font.Italic = False
        optionsDescriptionStyleRule1.Style.Font.Name = "Tahoma"
        optionsDescriptionStyleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(20.0R, Telerik.Reporting.Drawing.UnitType.Point)
        optionsDescriptionStyleRule1.Style.Font.Strikeout = False
        optionsDescriptionStyleRule1.Style.Font.Underline = False
        optionsNameStyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Caption")})
        optionsNameStyleRule1.Style.Color = System.Drawing.Color.Black
        optionsNameStyleRule1.Style.Font.Bold = False
        optionsNameStyleRule1.Style.Font.Italic = False
        optionsNameStyleRule1.Style.Font.Name = "Tahoma"
        optionsNameStyleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        optionsNameStyleRule1.Style.Font.Strikeout = False
        optionsNameStyleRule1.Style.Font.Underline = False
        optionsNameStyleRule1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        titleStyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Data")})
        titleStyleRule1.Style.Font.Bold = False
        titleStyleRule1.Style.Font.Italic = False
        titleStyleRule1.Style.Font.Name = "Tahoma"
        titleStyleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        titleStyleRule1.Style.Font.Strikeout = False
        titleStyleRule1.Style.Font.Underline = False
        titleStyleRule1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        styleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("PageInfo")})
        styleRule1.Style.Font.Bold = False
        styleRule1.Style.Font.Italic = False
        styleRule1.Style.Font.Name = "Tahoma"
        styleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        styleRule1.Style.Font.Strikeout = False
        styleRule1.Style.Font.Underline = False
        styleRule1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.StyleSheet.AddRange(New Telerik.Reporting.Drawing.StyleRule() {optionsDescriptionStyleRule1, optionsNameStyleRule1, titleStyleRule1, styleRule1})
        Me.Width = New Telerik.Reporting.Drawing.Unit(19.98662567138672R, Telerik.Reporting.Drawing.UnitType.Cm)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub
    Friend WithEvents pageHeader As Telerik.Reporting.PageHeaderSection
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtdocnameenglish As Telerik.Reporting.TextBox
    Friend WithEvents txtheadername As Telerik.Reporting.TextBox
    Friend WithEvents txtdocnamearabic As Telerik.Reporting.TextBox
    Friend WithEvents Panel1 As Telerik.Reporting.Panel
    Friend WithEvents TextBox4 As Telerik.Reporting.TextBox
    Friend WithEvents txtdate As Telerik.Reporting.TextBox
    Friend WithEvents TextBox6 As Telerik.Reporting.TextBox
    Friend WithEvents txtsidenamelabel As Telerik.Reporting.TextBox
    Friend WithEvents txtsidename As Telerik.Reporting.TextBox
    Friend WithEvents TextBox9 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox11 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox12 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox16 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox14 As Telerik.Reporting.TextBox
    Friend WithEvents txtaddress As Telerik.Reporting.TextBox
    Friend WithEvents txtphone As Telerik.Reporting.TextBox
    Friend WithEvents ReportFooterSection As Telerik.Reporting.ReportFooterSection
    Friend WithEvents PageFooterSection As Telerik.Reporting.PageFooterSection
    Friend WithEvents txtpartno As Telerik.Reporting.TextBox
    Friend WithEvents txtqty As Telerik.Reporting.TextBox
    Friend WithEvents txtdescription As Telerik.Reporting.TextBox
    Friend WithEvents Group1 As Telerik.Reporting.Group
    Friend WithEvents GroupFooterSection1 As Telerik.Reporting.GroupFooterSection
    Friend WithEvents GroupHeaderSection1 As Telerik.Reporting.GroupHeaderSection
    Friend WithEvents lblqty As Telerik.Reporting.TextBox
    Friend WithEvents lblpartno As Telerik.Reporting.TextBox
    Friend WithEvents LBLDescription As Telerik.Reporting.TextBox
    Friend WithEvents LogoImage As Telerik.Reporting.PictureBox
    Friend WithEvents Panel2 As Telerik.Reporting.Panel
    Friend WithEvents ReportFooterImg As Telerik.Reporting.PictureBox
    Friend WithEvents PageFooterImage As Telerik.Reporting.PictureBox
    Friend WithEvents lblweight As Telerik.Reporting.TextBox
    Friend WithEvents txtweight As Telerik.Reporting.TextBox
    Friend WithEvents Spacer As Telerik.Reporting.TextBox
    Friend WithEvents txttotalweight As Telerik.Reporting.TextBox
    Friend WithEvents lblunit As Telerik.Reporting.TextBox
    Friend WithEvents txtunit As Telerik.Reporting.TextBox
    Friend WithEvents currentTimeTextBox As Telerik.Reporting.TextBox
    Friend WithEvents pageInfoTextBox As Telerik.Reporting.TextBox
    Friend WithEvents lblcode As Telerik.Reporting.TextBox
    Friend WithEvents txtcode As Telerik.Reporting.TextBox
    Friend WithEvents TextBox2 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox3 As Telerik.Reporting.TextBox
End Class
