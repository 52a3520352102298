Partial Class CYVELIAInvoice
    Inherits Telerik.Reporting.Report
    Private Sub InitializeComponent()
        Dim StyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule2 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule3 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule4 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Me.pageHeader = New Telerik.Reporting.PageHeaderSection()
        Me.PanelDocName = New Telerik.Reporting.Panel()
        Me.txttitle = New Telerik.Reporting.TextBox()
        Me.Panel1 = New Telerik.Reporting.Panel()
        Me.txtdate = New Telerik.Reporting.TextBox()
        Me.TextBox4 = New Telerik.Reporting.TextBox()
        Me.TextBox13 = New Telerik.Reporting.TextBox()
        Me.txtedate = New Telerik.Reporting.TextBox()
        Me.Panel6 = New Telerik.Reporting.Panel()
        Me.TextBox3 = New Telerik.Reporting.TextBox()
        Me.TextBox7 = New Telerik.Reporting.TextBox()
        Me.TextBox14 = New Telerik.Reporting.TextBox()
        Me.txteclientname = New Telerik.Reporting.TextBox()
        Me.Panel12 = New Telerik.Reporting.Panel()
        Me.TextBox6 = New Telerik.Reporting.TextBox()
        Me.TextBox9 = New Telerik.Reporting.TextBox()
        Me.TextBox15 = New Telerik.Reporting.TextBox()
        Me.txtephone = New Telerik.Reporting.TextBox()
        Me.Panel13 = New Telerik.Reporting.Panel()
        Me.TextBox8 = New Telerik.Reporting.TextBox()
        Me.TextBox11 = New Telerik.Reporting.TextBox()
        Me.TextBox16 = New Telerik.Reporting.TextBox()
        Me.txteaddress = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtcode = New Telerik.Reporting.TextBox()
        Me.txtpartno = New Telerik.Reporting.TextBox()
        Me.txtnettotal = New Telerik.Reporting.TextBox()
        Me.txtsalestaxesamount = New Telerik.Reporting.TextBox()
        Me.txtsalestaxes = New Telerik.Reporting.TextBox()
        Me.txttotal = New Telerik.Reporting.TextBox()
        Me.txtprice = New Telerik.Reporting.TextBox()
        Me.txtqty = New Telerik.Reporting.TextBox()
        Me.txtitemname = New Telerik.Reporting.TextBox()
        Me.ReportFooterSection = New Telerik.Reporting.ReportFooterSection()
        Me.txttoken = New Telerik.Reporting.TextBox()
        Me.Panel11 = New Telerik.Reporting.Panel()
        Me.PanelRemarks = New Telerik.Reporting.Panel()
        Me.TextBox5 = New Telerik.Reporting.TextBox()
        Me.txtremarks = New Telerik.Reporting.TextBox()
        Me.PageFooterSection = New Telerik.Reporting.PageFooterSection()
        Me.txtfooter = New Telerik.Reporting.TextBox()
        Me.Group1 = New Telerik.Reporting.Group()
        Me.GroupFooterSection1 = New Telerik.Reporting.GroupFooterSection()
        Me.Spacer = New Telerik.Reporting.Panel()
        Me.Panel2 = New Telerik.Reporting.Panel()
        Me.Panel4 = New Telerik.Reporting.Panel()
        Me.TextBox2 = New Telerik.Reporting.TextBox()
        Me.txttotalitems = New Telerik.Reporting.TextBox()
        Me.Panel7 = New Telerik.Reporting.Panel()
        Me.lbltotalsalestaxes = New Telerik.Reporting.TextBox()
        Me.txtsalestaxesamounttotal = New Telerik.Reporting.TextBox()
        Me.Panel8 = New Telerik.Reporting.Panel()
        Me.lblitemstotalplussalestaxes = New Telerik.Reporting.TextBox()
        Me.txtitemstotalplussalestaxes = New Telerik.Reporting.TextBox()
        Me.Panel3 = New Telerik.Reporting.Panel()
        Me.Panel5 = New Telerik.Reporting.Panel()
        Me.TextBox1 = New Telerik.Reporting.TextBox()
        Me.txtdiscount = New Telerik.Reporting.TextBox()
        Me.Panel9 = New Telerik.Reporting.Panel()
        Me.TextBox10 = New Telerik.Reporting.TextBox()
        Me.txtadditions = New Telerik.Reporting.TextBox()
        Me.Panel10 = New Telerik.Reporting.Panel()
        Me.TextBox12 = New Telerik.Reporting.TextBox()
        Me.txtnet = New Telerik.Reporting.TextBox()
        Me.GroupHeaderSection1 = New Telerik.Reporting.GroupHeaderSection()
        Me.lblcode = New Telerik.Reporting.TextBox()
        Me.lblpartno = New Telerik.Reporting.TextBox()
        Me.lblnettotal = New Telerik.Reporting.TextBox()
        Me.lblsalestaxesmount = New Telerik.Reporting.TextBox()
        Me.lblsalestaxes = New Telerik.Reporting.TextBox()
        Me.lbltotal = New Telerik.Reporting.TextBox()
        Me.lblprice = New Telerik.Reporting.TextBox()
        Me.lblqty = New Telerik.Reporting.TextBox()
        Me.lblitemname = New Telerik.Reporting.TextBox()
        Me.logoimage = New Telerik.Reporting.PictureBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'pageHeader
        '
        Me.pageHeader.Height = New Telerik.Reporting.Drawing.Unit(5.446889877319336R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.pageHeader.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.logoimage, Me.PanelDocName, Me.Panel1, Me.Panel6, Me.Panel12, Me.Panel13})
        Me.pageHeader.Name = "pageHeader"
        Me.pageHeader.Style.Visible = True
        '
        'PanelDocName
        '
        Me.PanelDocName.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDocName.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txttitle})
        Me.PanelDocName.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.28012943267822266R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.PanelDocName.Name = "PanelDocName"
        Me.PanelDocName.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.4791666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'txttitle
        '
        Me.txttitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.txttitle.Name = "txttitle"
        Me.txttitle.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.4791666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttitle.Style.Font.Bold = True
        Me.txttitle.Style.Font.Name = "Arial"
        Me.txttitle.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(16.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txttitle.Style.Font.Underline = True
        Me.txttitle.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txttitle.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txttitle.Value = "فاتورة مبيعات : 15"
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtdate, Me.TextBox4, Me.TextBox13, Me.txtedate})
        Me.Panel1.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7592961192131042R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'txtdate
        '
        Me.txtdate.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtdate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(7.191745758056641R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdate.Name = "txtdate"
        Me.txtdate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.3119680881500244R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdate.Style.Color = System.Drawing.Color.Black
        Me.txtdate.Style.Font.Bold = True
        Me.txtdate.Style.Font.Italic = False
        Me.txtdate.Style.Font.Name = "Arial"
        Me.txtdate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdate.Style.Font.Strikeout = False
        Me.txtdate.Style.Font.Underline = False
        Me.txtdate.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtdate.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtdate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtdate.Value = "تاريخ"
        '
        'TextBox4
        '
        Me.TextBox4.Culture = New System.Globalization.CultureInfo("en")
        Me.TextBox4.Dock = System.Windows.Forms.DockStyle.Left
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9047619104385376R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox4.Style.Color = System.Drawing.Color.Black
        Me.TextBox4.Style.Font.Bold = True
        Me.TextBox4.Style.Font.Italic = False
        Me.TextBox4.Style.Font.Name = "Simplified Arabic"
        Me.TextBox4.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox4.Style.Font.Strikeout = False
        Me.TextBox4.Style.Font.Underline = False
        Me.TextBox4.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox4.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox4.Value = "Date "
        '
        'TextBox13
        '
        Me.TextBox13.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox13.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.914741516113281R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7035024762153625R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox13.Style.Color = System.Drawing.Color.Black
        Me.TextBox13.Style.Font.Bold = True
        Me.TextBox13.Style.Font.Italic = False
        Me.TextBox13.Style.Font.Name = "Simplified Arabic"
        Me.TextBox13.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox13.Style.Font.Strikeout = False
        Me.TextBox13.Style.Font.Underline = False
        Me.TextBox13.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox13.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox13.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox13.Value = ": "
        '
        'txtedate
        '
        Me.txtedate.Culture = New System.Globalization.CultureInfo("en")
        Me.txtedate.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtedate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.75R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtedate.Name = "txtedate"
        Me.txtedate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(15.656487464904785R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtedate.Style.Color = System.Drawing.Color.Black
        Me.txtedate.Style.Font.Bold = True
        Me.txtedate.Style.Font.Italic = False
        Me.txtedate.Style.Font.Name = "Simplified Arabic"
        Me.txtedate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtedate.Style.Font.Strikeout = False
        Me.txtedate.Style.Font.Underline = False
        Me.txtedate.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtedate.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtedate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel6
        '
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox3, Me.TextBox7, Me.TextBox14, Me.txteclientname})
        Me.Panel6.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(1.0822128057479858R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'TextBox3
        '
        Me.TextBox3.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox3.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(7.191745758056641R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.3119680881500244R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox3.Style.Color = System.Drawing.Color.Black
        Me.TextBox3.Style.Font.Bold = True
        Me.TextBox3.Style.Font.Italic = False
        Me.TextBox3.Style.Font.Name = "Arial"
        Me.TextBox3.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox3.Style.Font.Strikeout = False
        Me.TextBox3.Style.Font.Underline = False
        Me.TextBox3.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox3.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox3.Value = "العميل"
        '
        'TextBox7
        '
        Me.TextBox7.Culture = New System.Globalization.CultureInfo("en")
        Me.TextBox7.Dock = System.Windows.Forms.DockStyle.Left
        Me.TextBox7.Name = "TextBox7"
        Me.TextBox7.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9047619104385376R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox7.Style.Color = System.Drawing.Color.Black
        Me.TextBox7.Style.Font.Bold = True
        Me.TextBox7.Style.Font.Italic = False
        Me.TextBox7.Style.Font.Name = "Simplified Arabic"
        Me.TextBox7.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox7.Style.Font.Strikeout = False
        Me.TextBox7.Style.Font.Underline = False
        Me.TextBox7.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox7.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox7.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox7.Value = "To"
        '
        'TextBox14
        '
        Me.TextBox14.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox14.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.914741516113281R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7035024762153625R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox14.Style.Color = System.Drawing.Color.Black
        Me.TextBox14.Style.Font.Bold = True
        Me.TextBox14.Style.Font.Italic = False
        Me.TextBox14.Style.Font.Name = "Simplified Arabic"
        Me.TextBox14.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox14.Style.Font.Strikeout = False
        Me.TextBox14.Style.Font.Underline = False
        Me.TextBox14.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox14.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox14.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox14.Value = ": "
        '
        'txteclientname
        '
        Me.txteclientname.Culture = New System.Globalization.CultureInfo("en")
        Me.txteclientname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txteclientname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.75R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txteclientname.Name = "txteclientname"
        Me.txteclientname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(15.656487464904785R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txteclientname.Style.Color = System.Drawing.Color.Black
        Me.txteclientname.Style.Font.Bold = True
        Me.txteclientname.Style.Font.Italic = False
        Me.txteclientname.Style.Font.Name = "Simplified Arabic"
        Me.txteclientname.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txteclientname.Style.Font.Strikeout = False
        Me.txteclientname.Style.Font.Underline = False
        Me.txteclientname.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txteclientname.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txteclientname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel12
        '
        Me.Panel12.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel12.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox6, Me.TextBox9, Me.TextBox15, Me.txtephone})
        Me.Panel12.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(1.4051294326782227R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel12.Name = "Panel12"
        Me.Panel12.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'TextBox6
        '
        Me.TextBox6.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox6.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(7.191745758056641R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.3119680881500244R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox6.Style.Color = System.Drawing.Color.Black
        Me.TextBox6.Style.Font.Bold = True
        Me.TextBox6.Style.Font.Italic = False
        Me.TextBox6.Style.Font.Name = "Arial"
        Me.TextBox6.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox6.Style.Font.Strikeout = False
        Me.TextBox6.Style.Font.Underline = False
        Me.TextBox6.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox6.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox6.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox6.Value = "التليفون"
        '
        'TextBox9
        '
        Me.TextBox9.Culture = New System.Globalization.CultureInfo("en")
        Me.TextBox9.Dock = System.Windows.Forms.DockStyle.Left
        Me.TextBox9.Name = "TextBox9"
        Me.TextBox9.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9047619104385376R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox9.Style.Color = System.Drawing.Color.Black
        Me.TextBox9.Style.Font.Bold = True
        Me.TextBox9.Style.Font.Italic = False
        Me.TextBox9.Style.Font.Name = "Simplified Arabic"
        Me.TextBox9.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox9.Style.Font.Strikeout = False
        Me.TextBox9.Style.Font.Underline = False
        Me.TextBox9.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox9.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox9.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox9.Value = "Phone"
        '
        'TextBox15
        '
        Me.TextBox15.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox15.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.914741516113281R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox15.Name = "TextBox15"
        Me.TextBox15.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7035024762153625R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox15.Style.Color = System.Drawing.Color.Black
        Me.TextBox15.Style.Font.Bold = True
        Me.TextBox15.Style.Font.Italic = False
        Me.TextBox15.Style.Font.Name = "Simplified Arabic"
        Me.TextBox15.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox15.Style.Font.Strikeout = False
        Me.TextBox15.Style.Font.Underline = False
        Me.TextBox15.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox15.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox15.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox15.Value = ": "
        '
        'txtephone
        '
        Me.txtephone.Culture = New System.Globalization.CultureInfo("en")
        Me.txtephone.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtephone.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.75R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtephone.Name = "txtephone"
        Me.txtephone.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(15.656487464904785R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtephone.Style.Color = System.Drawing.Color.Black
        Me.txtephone.Style.Font.Bold = True
        Me.txtephone.Style.Font.Italic = False
        Me.txtephone.Style.Font.Name = "Simplified Arabic"
        Me.txtephone.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtephone.Style.Font.Strikeout = False
        Me.txtephone.Style.Font.Underline = False
        Me.txtephone.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtephone.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtephone.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel13
        '
        Me.Panel13.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel13.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox8, Me.TextBox11, Me.TextBox16, Me.txteaddress})
        Me.Panel13.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(1.7280460596084595R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel13.Name = "Panel13"
        Me.Panel13.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'TextBox8
        '
        Me.TextBox8.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox8.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(7.191745758056641R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.3119680881500244R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox8.Style.Color = System.Drawing.Color.Black
        Me.TextBox8.Style.Font.Bold = True
        Me.TextBox8.Style.Font.Italic = False
        Me.TextBox8.Style.Font.Name = "Arial"
        Me.TextBox8.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox8.Style.Font.Strikeout = False
        Me.TextBox8.Style.Font.Underline = False
        Me.TextBox8.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox8.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox8.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox8.Value = "العنوان"
        '
        'TextBox11
        '
        Me.TextBox11.Culture = New System.Globalization.CultureInfo("en")
        Me.TextBox11.Dock = System.Windows.Forms.DockStyle.Left
        Me.TextBox11.Name = "TextBox11"
        Me.TextBox11.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.9047619104385376R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox11.Style.Color = System.Drawing.Color.Black
        Me.TextBox11.Style.Font.Bold = True
        Me.TextBox11.Style.Font.Italic = False
        Me.TextBox11.Style.Font.Name = "Simplified Arabic"
        Me.TextBox11.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox11.Style.Font.Strikeout = False
        Me.TextBox11.Style.Font.Underline = False
        Me.TextBox11.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox11.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox11.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox11.Value = "Address"
        '
        'TextBox16
        '
        Me.TextBox16.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox16.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.914741516113281R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox16.Name = "TextBox16"
        Me.TextBox16.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7035024762153625R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox16.Style.Color = System.Drawing.Color.Black
        Me.TextBox16.Style.Font.Bold = True
        Me.TextBox16.Style.Font.Italic = False
        Me.TextBox16.Style.Font.Name = "Simplified Arabic"
        Me.TextBox16.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox16.Style.Font.Strikeout = False
        Me.TextBox16.Style.Font.Underline = False
        Me.TextBox16.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox16.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.TextBox16.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox16.Value = ": "
        '
        'txteaddress
        '
        Me.txteaddress.Culture = New System.Globalization.CultureInfo("en")
        Me.txteaddress.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txteaddress.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.75R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txteaddress.Name = "txteaddress"
        Me.txteaddress.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(15.656487464904785R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txteaddress.Style.Color = System.Drawing.Color.Black
        Me.txteaddress.Style.Font.Bold = True
        Me.txteaddress.Style.Font.Italic = False
        Me.txteaddress.Style.Font.Name = "Simplified Arabic"
        Me.txteaddress.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txteaddress.Style.Font.Strikeout = False
        Me.txteaddress.Style.Font.Underline = False
        Me.txteaddress.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txteaddress.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txteaddress.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'detail
        '
        Me.detail.Height = New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtcode, Me.txtpartno, Me.txtnettotal, Me.txtsalestaxesamount, Me.txtsalestaxes, Me.txttotal, Me.txtprice, Me.txtqty, Me.txtitemname})
        Me.detail.Name = "detail"
        Me.detail.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.detail.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.detail.Style.Font.Name = "Tahoma"
        Me.detail.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'txtcode
        '
        Me.txtcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.677162170410156R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtcode.Name = "txtcode"
        Me.txtcode.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcode.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtcode.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtcode.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtcode.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtcode.Value = "=code"
        '
        'txtpartno
        '
        Me.txtpartno.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.650000095367432R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtpartno.Name = "txtpartno"
        Me.txtpartno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.027161955833435R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtpartno.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtpartno.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtpartno.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtpartno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtpartno.Value = "=partno"
        '
        'txtnettotal
        '
        Me.txtnettotal.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtnettotal.Format = "{0:N2}"
        Me.txtnettotal.Name = "txtnettotal"
        Me.txtnettotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.9583333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtnettotal.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtnettotal.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtnettotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtnettotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtnettotal.Value = "=(qty*price)+ qty*price*salestaxes*0.01"
        '
        'txtsalestaxesamount
        '
        Me.txtsalestaxesamount.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtsalestaxesamount.Format = "{0:N2}"
        Me.txtsalestaxesamount.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.9583333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtsalestaxesamount.Name = "txtsalestaxesamount"
        Me.txtsalestaxesamount.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7083333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsalestaxesamount.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtsalestaxesamount.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtsalestaxesamount.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtsalestaxesamount.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtsalestaxesamount.Value = "=qty*price*salestaxes*0.01"
        '
        'txtsalestaxes
        '
        Me.txtsalestaxes.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtsalestaxes.Format = "{0:N2}"
        Me.txtsalestaxes.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.6666666269302368R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtsalestaxes.Name = "txtsalestaxes"
        Me.txtsalestaxes.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.4625002443790436R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsalestaxes.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtsalestaxes.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtsalestaxes.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtsalestaxes.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtsalestaxes.Value = "=salestaxes"
        '
        'txttotal
        '
        Me.txttotal.Dock = System.Windows.Forms.DockStyle.Left
        Me.txttotal.Format = "{0:N2}"
        Me.txttotal.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.129166841506958R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttotal.Name = "txttotal"
        Me.txttotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.78125R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttotal.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txttotal.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txttotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txttotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txttotal.Value = "=qty*price"
        '
        'txtprice
        '
        Me.txtprice.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtprice.Format = "{0:N2}"
        Me.txtprice.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.910416841506958R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtprice.Name = "txtprice"
        Me.txtprice.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.6666666865348816R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtprice.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtprice.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtprice.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtprice.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtprice.Value = "=price"
        '
        'txtqty
        '
        Me.txtqty.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtqty.Format = "{0:N2}"
        Me.txtqty.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.5770835876464844R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtqty.Name = "txtqty"
        Me.txtqty.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.65625R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtqty.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtqty.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtqty.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtqty.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtqty.Value = "=qty"
        '
        'txtitemname
        '
        Me.txtitemname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtitemname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtitemname.Name = "txtitemname"
        Me.txtitemname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.597883701324463R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtitemname.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtitemname.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtitemname.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtitemname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtitemname.Value = "=name"
        '
        'ReportFooterSection
        '
        Me.ReportFooterSection.Height = New Telerik.Reporting.Drawing.Unit(2.1539671421051025R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.ReportFooterSection.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txttoken, Me.Panel11, Me.PanelRemarks})
        Me.ReportFooterSection.Name = "ReportFooterSection"
        Me.ReportFooterSection.Style.Visible = True
        '
        'txttoken
        '
        Me.txttoken.Dock = System.Windows.Forms.DockStyle.Top
        Me.txttoken.Name = "txttoken"
        Me.txttoken.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.7769169807434082R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttoken.Style.BackgroundColor = System.Drawing.Color.Silver
        Me.txttoken.Style.Font.Bold = True
        Me.txttoken.Style.Font.Name = "Simplified Arabic"
        Me.txttoken.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txttoken.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txttoken.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txttoken.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txttoken.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txttoken.Style.Visible = True
        Me.txttoken.Value = "فقط"
        '
        'Panel11
        '
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.3059110641479492R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.12006505578756332R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'PanelRemarks
        '
        Me.PanelRemarks.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelRemarks.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox5, Me.txtremarks})
        Me.PanelRemarks.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.42597612738609314R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.PanelRemarks.Name = "PanelRemarks"
        Me.PanelRemarks.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.PanelRemarks.Style.Font.Bold = True
        Me.PanelRemarks.Style.Font.Name = "Simplified Arabic"
        Me.PanelRemarks.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'TextBox5
        '
        Me.TextBox5.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox5.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.5R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.2083333730697632R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox5.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox5.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox5.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox5.Value = "ملاحظـــات"
        '
        'txtremarks
        '
        Me.txtremarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtremarks.Name = "txtremarks"
        Me.txtremarks.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(16.507936477661133R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtremarks.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtremarks.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtremarks.Style.Font.Name = "Arial"
        Me.txtremarks.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtremarks.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtremarks.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'PageFooterSection
        '
        Me.PageFooterSection.Height = New Telerik.Reporting.Drawing.Unit(2.322751045227051R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageFooterSection.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtfooter})
        Me.PageFooterSection.Name = "PageFooterSection"
        Me.PageFooterSection.Style.BorderColor.Top = System.Drawing.Color.Gray
        Me.PageFooterSection.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.PageFooterSection.Style.BorderWidth.Top = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.PageFooterSection.Style.Font.Bold = True
        Me.PageFooterSection.Style.Font.Name = "Simplified Arabic"
        Me.PageFooterSection.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'txtfooter
        '
        Me.txtfooter.Culture = New System.Globalization.CultureInfo("en")
        Me.txtfooter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtfooter.Name = "txtfooter"
        Me.txtfooter.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.322751045227051R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtfooter.Style.Font.Bold = True
        Me.txtfooter.Style.Font.Name = "Arial"
        Me.txtfooter.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtfooter.Style.Font.Underline = False
        Me.txtfooter.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtfooter.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtfooter.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Top
        '
        'Group1
        '
        Me.Group1.GroupFooter = Me.GroupFooterSection1
        Me.Group1.GroupHeader = Me.GroupHeaderSection1
        Me.Group1.Name = "Group1"
        '
        'GroupFooterSection1
        '
        Me.GroupFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(1.15625R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Spacer, Me.Panel2, Me.Panel3})
        Me.GroupFooterSection1.Name = "GroupFooterSection1"
        Me.GroupFooterSection1.Style.Font.Bold = True
        Me.GroupFooterSection1.Style.Font.Name = "Tahoma"
        Me.GroupFooterSection1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.GroupFooterSection1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.GroupFooterSection1.Style.Visible = True
        '
        'Spacer
        '
        Me.Spacer.Dock = System.Windows.Forms.DockStyle.Top
        Me.Spacer.Name = "Spacer"
        Me.Spacer.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.14089839160442352R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'Panel2
        '
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel2.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Panel4, Me.Panel7, Me.Panel8})
        Me.Panel2.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(4.108333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.14089839160442352R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5999996662139893R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(1.01535165309906R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel4.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox2, Me.txttotalitems})
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5999996662139893R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel4.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel4.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel4.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel4.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'TextBox2
        '
        Me.TextBox2.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox2.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.568828582763672R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox2.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox2.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox2.Style.Font.Name = "Traditional Arabic"
        Me.TextBox2.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox2.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox2.Value = "قيمة الأصناف "
        '
        'txttotalitems
        '
        Me.txttotalitems.Dock = System.Windows.Forms.DockStyle.Right
        Me.txttotalitems.Format = "{0:N2}"
        Me.txttotalitems.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.0834909677505493R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttotalitems.Name = "txttotalitems"
        Me.txttotalitems.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttotalitems.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txttotalitems.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txttotalitems.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txttotalitems.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txttotalitems.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel7
        '
        Me.Panel7.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel7.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.lbltotalsalestaxes, Me.txtsalestaxesamounttotal})
        Me.Panel7.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5999996662139893R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel7.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel7.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel7.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel7.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'lbltotalsalestaxes
        '
        Me.lbltotalsalestaxes.Dock = System.Windows.Forms.DockStyle.Right
        Me.lbltotalsalestaxes.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.568828582763672R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lbltotalsalestaxes.Name = "lbltotalsalestaxes"
        Me.lbltotalsalestaxes.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lbltotalsalestaxes.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lbltotalsalestaxes.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.lbltotalsalestaxes.Style.Font.Name = "Traditional Arabic"
        Me.lbltotalsalestaxes.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lbltotalsalestaxes.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lbltotalsalestaxes.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lbltotalsalestaxes.Value = "قيمة ض م"
        '
        'txtsalestaxesamounttotal
        '
        Me.txtsalestaxesamounttotal.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtsalestaxesamounttotal.Format = "{0:N2}"
        Me.txtsalestaxesamounttotal.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.0834909677505493R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtsalestaxesamounttotal.Name = "txtsalestaxesamounttotal"
        Me.txtsalestaxesamounttotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtsalestaxesamounttotal.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtsalestaxesamounttotal.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtsalestaxesamounttotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtsalestaxesamounttotal.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtsalestaxesamounttotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel8
        '
        Me.Panel8.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel8.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.lblitemstotalplussalestaxes, Me.txtitemstotalplussalestaxes})
        Me.Panel8.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.5833333134651184R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5999996662139893R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel8.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel8.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel8.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel8.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'lblitemstotalplussalestaxes
        '
        Me.lblitemstotalplussalestaxes.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblitemstotalplussalestaxes.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.568828582763672R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemstotalplussalestaxes.Name = "lblitemstotalplussalestaxes"
        Me.lblitemstotalplussalestaxes.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemstotalplussalestaxes.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.lblitemstotalplussalestaxes.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.lblitemstotalplussalestaxes.Style.Font.Name = "Traditional Arabic"
        Me.lblitemstotalplussalestaxes.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblitemstotalplussalestaxes.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.lblitemstotalplussalestaxes.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblitemstotalplussalestaxes.Value = "قيمة + ض م"
        '
        'txtitemstotalplussalestaxes
        '
        Me.txtitemstotalplussalestaxes.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtitemstotalplussalestaxes.Format = "{0:N2}"
        Me.txtitemstotalplussalestaxes.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.0834909677505493R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtitemstotalplussalestaxes.Name = "txtitemstotalplussalestaxes"
        Me.txtitemstotalplussalestaxes.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtitemstotalplussalestaxes.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtitemstotalplussalestaxes.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtitemstotalplussalestaxes.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtitemstotalplussalestaxes.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtitemstotalplussalestaxes.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel3
        '
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel3.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Panel5, Me.Panel9, Me.Panel10})
        Me.Panel3.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(-0.125R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.14089839160442352R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(1.01535165309906R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'Panel5
        '
        Me.Panel5.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel5.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox1, Me.txtdiscount})
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel5.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel5.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel5.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel5.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox1.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.202162504196167R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox1.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox1.Style.Font.Name = "Traditional Arabic"
        Me.TextBox1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox1.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox1.Value = "خصومـات"
        '
        'txtdiscount
        '
        Me.txtdiscount.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtdiscount.Format = "{0:N2}"
        Me.txtdiscount.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.7168248891830444R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdiscount.Name = "txtdiscount"
        Me.txtdiscount.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtdiscount.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtdiscount.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtdiscount.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtdiscount.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtdiscount.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel9
        '
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel9.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox10, Me.txtadditions})
        Me.Panel9.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel9.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel9.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel9.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel9.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'TextBox10
        '
        Me.TextBox10.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox10.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.202162504196167R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox10.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox10.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox10.Style.Font.Name = "Traditional Arabic"
        Me.TextBox10.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox10.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox10.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox10.Value = "اضافات"
        '
        'txtadditions
        '
        Me.txtadditions.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtadditions.Format = "{0:N2}"
        Me.txtadditions.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.7168248891830444R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtadditions.Name = "txtadditions"
        Me.txtadditions.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtadditions.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtadditions.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtadditions.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtadditions.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtadditions.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel10
        '
        Me.Panel10.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel10.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox12, Me.txtnet})
        Me.Panel10.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.5833333134651184R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel10.Style.Padding.Bottom = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel10.Style.Padding.Left = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel10.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.Panel10.Style.Padding.Top = New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch)
        '
        'TextBox12
        '
        Me.TextBox12.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox12.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.202162504196167R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox12.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox12.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox12.Style.Font.Name = "Traditional Arabic"
        Me.TextBox12.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox12.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox12.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox12.Value = "صافى القيمة"
        '
        'txtnet
        '
        Me.txtnet.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtnet.Format = "{0:N2}"
        Me.txtnet.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.7168248891830444R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtnet.Name = "txtnet"
        Me.txtnet.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.4853376150131226R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.2916666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtnet.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtnet.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtnet.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtnet.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtnet.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'GroupHeaderSection1
        '
        Me.GroupHeaderSection1.Height = New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.lblcode, Me.lblpartno, Me.lblnettotal, Me.lblsalestaxesmount, Me.lblsalestaxes, Me.lbltotal, Me.lblprice, Me.lblqty, Me.lblitemname})
        Me.GroupHeaderSection1.Name = "GroupHeaderSection1"
        Me.GroupHeaderSection1.PrintOnEveryPage = True
        Me.GroupHeaderSection1.Style.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer), CType(CType(219, Byte), Integer))
        Me.GroupHeaderSection1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.GroupHeaderSection1.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.GroupHeaderSection1.Style.Font.Bold = True
        Me.GroupHeaderSection1.Style.Font.Name = "Tahoma"
        Me.GroupHeaderSection1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'lblcode
        '
        Me.lblcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.677162170410156R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblcode.Name = "lblcode"
        Me.lblcode.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.031171202659607R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblcode.Style.Font.Name = "Tahoma"
        Me.lblcode.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblcode.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.02500000037252903R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblcode.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblcode.Value = "كود"
        '
        'lblpartno
        '
        Me.lblpartno.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.650000095367432R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblpartno.Name = "lblpartno"
        Me.lblpartno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.027161955833435R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblpartno.Style.Font.Name = "Tahoma"
        Me.lblpartno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblpartno.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblpartno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblpartno.Value = "رقم القطعه" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "Part no"
        '
        'lblnettotal
        '
        Me.lblnettotal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblnettotal.Name = "lblnettotal"
        Me.lblnettotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.9583333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblnettotal.Style.Font.Name = "Tahoma"
        Me.lblnettotal.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblnettotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblnettotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblnettotal.Value = "إجمالى + ض.م."
        '
        'lblsalestaxesmount
        '
        Me.lblsalestaxesmount.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblsalestaxesmount.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.9583333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblsalestaxesmount.Name = "lblsalestaxesmount"
        Me.lblsalestaxesmount.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.7083333134651184R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblsalestaxesmount.Style.Font.Name = "Tahoma"
        Me.lblsalestaxesmount.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblsalestaxesmount.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblsalestaxesmount.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblsalestaxesmount.Value = "قيمة" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ض.م."
        '
        'lblsalestaxes
        '
        Me.lblsalestaxes.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblsalestaxes.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(1.6666666269302368R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblsalestaxes.Name = "lblsalestaxes"
        Me.lblsalestaxes.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.4625002443790436R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblsalestaxes.Style.Font.Name = "Tahoma"
        Me.lblsalestaxes.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblsalestaxes.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblsalestaxes.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblsalestaxes.Value = "%" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "ض.م."
        '
        'lbltotal
        '
        Me.lbltotal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lbltotal.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.129166841506958R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lbltotal.Name = "lbltotal"
        Me.lbltotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.78125R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lbltotal.Style.Font.Name = "Tahoma"
        Me.lbltotal.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lbltotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lbltotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lbltotal.Value = "إجمالى"
        '
        'lblprice
        '
        Me.lblprice.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblprice.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.910416841506958R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblprice.Name = "lblprice"
        Me.lblprice.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.6666666865348816R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblprice.Style.Font.Name = "Tahoma"
        Me.lblprice.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblprice.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblprice.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblprice.Value = "سعر" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "الوحده"
        '
        'lblqty
        '
        Me.lblqty.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblqty.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.5770835876464844R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Name = "lblqty"
        Me.lblqty.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.65625R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Style.Font.Name = "Tahoma"
        Me.lblqty.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblqty.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblqty.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblqty.Value = "كميه"
        '
        'lblitemname
        '
        Me.lblitemname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblitemname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(4.233333587646484R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemname.Name = "lblitemname"
        Me.lblitemname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.597883701324463R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemname.Style.Font.Name = "Tahoma"
        Me.lblitemname.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblitemname.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblitemname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblitemname.Value = "إســـــم الصـــــنف"
        '
        'logoimage
        '
        Me.logoimage.Dock = System.Windows.Forms.DockStyle.Top
        Me.logoimage.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.logoimage.Name = "logoimage"
        Me.logoimage.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.711439847946167R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.logoimage.Sizing = Telerik.Reporting.Drawing.ImageSizeMode.Stretch
        Me.logoimage.Style.Font.Bold = False
        Me.logoimage.Style.Font.Italic = False
        Me.logoimage.Style.Font.Strikeout = False
        Me.logoimage.Style.Font.Underline = False
        '
        'CYVELIAInvoice
        '
        Me.Culture = New System.Globalization.CultureInfo("ar")
        Me.Groups.AddRange(New Telerik.Reporting.Group() {Me.Group1})
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.GroupHeaderSection1, Me.GroupFooterSection1, Me.pageHeader, Me.detail, Me.ReportFooterSection, Me.PageFooterSection})
        Me.PageSettings.Landscape = False
        Me.PageSettings.Margins.Bottom = New Telerik.Reporting.Drawing.Unit(0.6000000238418579R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Left = New Telerik.Reporting.Drawing.Unit(0.4000000059604645R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Right = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Top = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.Style.BackgroundColor = System.Drawing.Color.White
        StyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Title")})
        StyleRule1.Style.Color = System.Drawing.Color.Black
        StyleRule1.Style.Font.Bold = True
        StyleRule1.Style.Font.Italic = False
        StyleRule1.Style.Font.Name = "Tahoma"
        StyleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(20.0R, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule1.Style.Font.Strikeout = False
        StyleRule1.Style.Font.Underline = False
        StyleRule2.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Caption")})
        StyleRule2.Style.Color = System.Drawing.Color.Black
        StyleRule2.Style.Font.Bold = False
        StyleRule2.Style.Font.Italic = False
        StyleRule2.Style.Font.Name = "Tahoma"
        StyleRule2.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule2.Style.Font.Strikeout = False
        StyleRule2.Style.Font.Underline = False
        StyleRule2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        StyleRule3.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Data")})
        StyleRule3.Style.Font.Bold = False
        StyleRule3.Style.Font.Italic = False
        StyleRule3.Style.Font.Name = "Tahoma"
        StyleRule3.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule3.Style.Font.Strikeout = False
        StyleRule3.Style.Font.Underline = False
        StyleRule3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        StyleRule4.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("PageInfo")})
        StyleRule4.Style.Font.Bold = False
        StyleRule4.Style.Font.Italic = False
        StyleRule4.Style.Font.Name = "Tahoma"
        StyleRule4.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule4.Style.Font.Strikeout = False
        StyleRule4.Style.Font.Underline = False
        StyleRule4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.StyleSheet.AddRange(New Telerik.Reporting.Drawing.StyleRule() {StyleRule1, StyleRule2, StyleRule3, StyleRule4})
        Me.Width = New Telerik.Reporting.Drawing.Unit(19.576719284057617R, Telerik.Reporting.Drawing.UnitType.Cm)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
