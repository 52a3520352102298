Partial Class OperationDocPrintRPT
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
        Me.txtstorename = New Telerik.Reporting.TextBox()
        Me.txtduedate = New Telerik.Reporting.TextBox()
        Me.txtsidename = New Telerik.Reporting.TextBox()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtcode = New Telerik.Reporting.TextBox()
        Me.txtpartno = New Telerik.Reporting.TextBox()
        Me.txtnettotal = New Telerik.Reporting.TextBox()
        Me.TextBox1 = New Telerik.Reporting.TextBox()
        Me.txtitemname = New Telerik.Reporting.TextBox()
        Me.ReportFooterSection = New Telerik.Reporting.ReportFooterSection()
        Me.Panel11 = New Telerik.Reporting.Panel()
        Me.PanelRemarks = New Telerik.Reporting.Panel()
        Me.TextBox5 = New Telerik.Reporting.TextBox()
        Me.txtremarks = New Telerik.Reporting.TextBox()
        Me.Group1 = New Telerik.Reporting.Group()
        Me.GroupFooterSection1 = New Telerik.Reporting.GroupFooterSection()
        Me.GroupHeaderSection1 = New Telerik.Reporting.GroupHeaderSection()
        Me.lblcode = New Telerik.Reporting.TextBox()
        Me.lblpartno = New Telerik.Reporting.TextBox()
        Me.lblnettotal = New Telerik.Reporting.TextBox()
        Me.lblqty = New Telerik.Reporting.TextBox()
        Me.lblitemname = New Telerik.Reporting.TextBox()
        Me.PageFooterSection1 = New Telerik.Reporting.PageFooterSection()
        Me.pageInfoTextBox = New Telerik.Reporting.TextBox()
        Me.currentTimeTextBox = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'pageHeader
        '
        Me.pageHeader.Height = New Telerik.Reporting.Drawing.Unit(2.854296922683716R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.pageHeader.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.PanelDocName, Me.Panel1, Me.txtduedate, Me.txtsidename})
        Me.pageHeader.Name = "pageHeader"
        Me.pageHeader.Style.Visible = True
        '
        'PanelDocName
        '
        Me.PanelDocName.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelDocName.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txttitle})
        Me.PanelDocName.Name = "PanelDocName"
        Me.PanelDocName.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.4791666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'txttitle
        '
        Me.txttitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.txttitle.Name = "txttitle"
        Me.txttitle.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.4791666567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txttitle.Style.Font.Bold = True
        Me.txttitle.Style.Font.Name = "Simplified Arabic"
        Me.txttitle.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(16.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txttitle.Style.Font.Underline = True
        Me.txttitle.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txttitle.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Panel1
        '
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtdate, Me.txtstorename})
        Me.Panel1.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.2169312238693237R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'txtdate
        '
        Me.txtdate.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtdate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(12.629830360412598R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdate.Name = "txtdate"
        Me.txtdate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(6.841069221496582R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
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
        Me.txtdate.Value = "تاريخ : "
        '
        'txtstorename
        '
        Me.txtstorename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtstorename.Name = "txtstorename"
        Me.txtstorename.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.629830360412598R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3229166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtstorename.Style.Color = System.Drawing.Color.Black
        Me.txtstorename.Style.Font.Bold = True
        Me.txtstorename.Style.Font.Italic = False
        Me.txtstorename.Style.Font.Name = "Arial"
        Me.txtstorename.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtstorename.Style.Font.Strikeout = False
        Me.txtstorename.Style.Font.Underline = False
        Me.txtstorename.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtstorename.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtstorename.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtstorename.Value = "مخزن : "
        '
        'txtduedate
        '
        Me.txtduedate.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtduedate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(12.629830360412598R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.0370371341705322R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtduedate.Name = "txtduedate"
        Me.txtduedate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(6.841069221496582R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.8172599673271179R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtduedate.Style.Color = System.Drawing.Color.Black
        Me.txtduedate.Style.Font.Bold = True
        Me.txtduedate.Style.Font.Italic = False
        Me.txtduedate.Style.Font.Name = "Arial"
        Me.txtduedate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtduedate.Style.Font.Strikeout = False
        Me.txtduedate.Style.Font.Underline = False
        Me.txtduedate.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtduedate.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtduedate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'txtsidename
        '
        Me.txtsidename.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtsidename.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.0370371341705322R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidename.Name = "txtsidename"
        Me.txtsidename.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.629830360412598R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.8172599673271179R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsidename.Style.Color = System.Drawing.Color.Black
        Me.txtsidename.Style.Font.Bold = True
        Me.txtsidename.Style.Font.Italic = False
        Me.txtsidename.Style.Font.Name = "Arial"
        Me.txtsidename.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtsidename.Style.Font.Strikeout = False
        Me.txtsidename.Style.Font.Underline = False
        Me.txtsidename.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.05000000074505806R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtsidename.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtsidename.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'detail
        '
        Me.detail.Height = New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtcode, Me.txtpartno, Me.txtnettotal, Me.TextBox1, Me.txtitemname})
        Me.detail.Name = "detail"
        Me.detail.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.detail.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.detail.Style.Font.Name = "Tahoma"
        Me.detail.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'txtcode
        '
        Me.txtcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.634537220001221R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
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
        Me.txtpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.607375621795654R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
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
        Me.txtnettotal.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtnettotal.Name = "txtnettotal"
        Me.txtnettotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.9166667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtnettotal.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtnettotal.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtnettotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtnettotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtnettotal.Value = "=remarks"
        '
        'TextBox1
        '
        Me.TextBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.TextBox1.Format = "{0:N2}"
        Me.TextBox1.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.9166667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.5625R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox1.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox1.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox1.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox1.Value = "=qty"
        '
        'txtitemname
        '
        Me.txtitemname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtitemname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.4791667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtitemname.Name = "txtitemname"
        Me.txtitemname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.4056501388549805R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.7648157477378845R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtitemname.Style.BorderStyle.Left = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtitemname.Style.BorderWidth.Left = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtitemname.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtitemname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtitemname.Value = "=name"
        '
        'ReportFooterSection
        '
        Me.ReportFooterSection.Height = New Telerik.Reporting.Drawing.Unit(1.2448923587799072R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.ReportFooterSection.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.Panel11, Me.PanelRemarks})
        Me.ReportFooterSection.Name = "ReportFooterSection"
        Me.ReportFooterSection.Style.Visible = True
        '
        'Panel11
        '
        Me.Panel11.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel11.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.12006505578756332R, Telerik.Reporting.Drawing.UnitType.Inch))
        '
        'PanelRemarks
        '
        Me.PanelRemarks.Dock = System.Windows.Forms.DockStyle.Top
        Me.PanelRemarks.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.TextBox5, Me.txtremarks})
        Me.PanelRemarks.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.30492714047431946R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.PanelRemarks.Name = "PanelRemarks"
        Me.PanelRemarks.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.PanelRemarks.Style.Font.Bold = True
        Me.PanelRemarks.Style.Font.Name = "Simplified Arabic"
        Me.PanelRemarks.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'TextBox5
        '
        Me.TextBox5.Dock = System.Windows.Forms.DockStyle.Right
        Me.TextBox5.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.402116775512695R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox5.Name = "TextBox5"
        Me.TextBox5.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.2083333730697632R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.TextBox5.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.TextBox5.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.TextBox5.Style.Font.Name = "Arial"
        Me.TextBox5.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.TextBox5.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox5.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox5.Value = "ملاحظـــات"
        '
        'txtremarks
        '
        Me.txtremarks.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtremarks.Name = "txtremarks"
        Me.txtremarks.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(16.402116775512695R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.3700650632381439R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.txtremarks.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.txtremarks.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.txtremarks.Style.Font.Name = "Arial"
        Me.txtremarks.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.019999999552965164R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.txtremarks.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.txtremarks.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'Group1
        '
        Me.Group1.GroupFooter = Me.GroupFooterSection1
        Me.Group1.GroupHeader = Me.GroupHeaderSection1
        Me.Group1.Name = "Group1"
        '
        'GroupFooterSection1
        '
        Me.GroupFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(0.2395833283662796R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupFooterSection1.Name = "GroupFooterSection1"
        Me.GroupFooterSection1.Style.Font.Bold = True
        Me.GroupFooterSection1.Style.Font.Name = "Tahoma"
        Me.GroupFooterSection1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.GroupFooterSection1.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.GroupFooterSection1.Style.Visible = False
        '
        'GroupHeaderSection1
        '
        Me.GroupHeaderSection1.Height = New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.GroupHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.lblcode, Me.lblpartno, Me.lblnettotal, Me.lblqty, Me.lblitemname})
        Me.GroupHeaderSection1.Name = "GroupHeaderSection1"
        Me.GroupHeaderSection1.PrintOnEveryPage = True
        Me.GroupHeaderSection1.Style.BackgroundColor = System.Drawing.Color.FromArgb(219, 219, 219)
        Me.GroupHeaderSection1.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.Solid
        Me.GroupHeaderSection1.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Pixel)
        Me.GroupHeaderSection1.Style.Font.Bold = True
        Me.GroupHeaderSection1.Style.Font.Name = "Tahoma"
        Me.GroupHeaderSection1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        '
        'lblcode
        '
        Me.lblcode.Dock = System.Windows.Forms.DockStyle.Right
        Me.lblcode.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.634537220001221R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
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
        Me.lblpartno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.607375621795654R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblpartno.Name = "lblpartno"
        Me.lblpartno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.027161955833435R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblpartno.Style.Font.Name = "Tahoma"
        Me.lblpartno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblpartno.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblpartno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblpartno.Value = "رقم القطعه" & vbCrLf & "Part no"
        '
        'lblnettotal
        '
        Me.lblnettotal.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblnettotal.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblnettotal.Name = "lblnettotal"
        Me.lblnettotal.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.9166667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblnettotal.Style.Font.Name = "Tahoma"
        Me.lblnettotal.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblnettotal.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblnettotal.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblnettotal.Value = "ملاحظات"
        '
        'lblqty
        '
        Me.lblqty.Dock = System.Windows.Forms.DockStyle.Left
        Me.lblqty.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(2.9166667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Name = "lblqty"
        Me.lblqty.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(0.5625R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblqty.Style.Font.Name = "Tahoma"
        Me.lblqty.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblqty.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblqty.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblqty.Value = "كميه"
        '
        'lblitemname
        '
        Me.lblitemname.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblitemname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(3.4791667461395264R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemname.Name = "lblitemname"
        Me.lblitemname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.4056501388549805R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.375R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.lblitemname.Style.Font.Name = "Tahoma"
        Me.lblitemname.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.lblitemname.Style.Padding.Right = New Telerik.Reporting.Drawing.Unit(0.029999999329447746R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.lblitemname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.lblitemname.Value = "إســـــم الصـــــنف"
        '
        'PageFooterSection1
        '
        Me.PageFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch)
        Me.PageFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.pageInfoTextBox, Me.currentTimeTextBox})
        Me.PageFooterSection1.Name = "PageFooterSection1"
        '
        'pageInfoTextBox
        '
        Me.pageInfoTextBox.Dock = System.Windows.Forms.DockStyle.Right
        Me.pageInfoTextBox.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.305292129516602R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.pageInfoTextBox.Name = "pageInfoTextBox"
        Me.pageInfoTextBox.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.3604164123535156R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.pageInfoTextBox.Style.Color = System.Drawing.Color.Black
        Me.pageInfoTextBox.Style.Font.Bold = False
        Me.pageInfoTextBox.Style.Font.Italic = False
        Me.pageInfoTextBox.Style.Font.Name = "Verdana"
        Me.pageInfoTextBox.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.pageInfoTextBox.Style.Font.Strikeout = False
        Me.pageInfoTextBox.Style.Font.Underline = False
        Me.pageInfoTextBox.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Left
        Me.pageInfoTextBox.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.pageInfoTextBox.StyleName = "PageInfo"
        Me.pageInfoTextBox.Value = "=PageNumber + ' \ ' + PageCount"
        '
        'currentTimeTextBox
        '
        Me.currentTimeTextBox.Dock = System.Windows.Forms.DockStyle.Left
        Me.currentTimeTextBox.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.0R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.currentTimeTextBox.Name = "currentTimeTextBox"
        Me.currentTimeTextBox.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.1895835399627686R, Telerik.Reporting.Drawing.UnitType.Inch), New Telerik.Reporting.Drawing.Unit(0.3854166567325592R, Telerik.Reporting.Drawing.UnitType.Inch))
        Me.currentTimeTextBox.Style.Font.Bold = False
        Me.currentTimeTextBox.Style.Font.Italic = False
        Me.currentTimeTextBox.Style.Font.Name = "Verdana"
        Me.currentTimeTextBox.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.currentTimeTextBox.Style.Font.Strikeout = False
        Me.currentTimeTextBox.Style.Font.Underline = False
        Me.currentTimeTextBox.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Right
        Me.currentTimeTextBox.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.currentTimeTextBox.StyleName = "PageInfo"
        Me.currentTimeTextBox.Value = "=NOW()"
        '
        'OperationDocPrintRPT
        '
        Me.Culture = New System.Globalization.CultureInfo("ar")
        Me.Groups.AddRange(New Telerik.Reporting.Group() {Me.Group1})
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.GroupHeaderSection1, Me.GroupFooterSection1, Me.pageHeader, Me.detail, Me.ReportFooterSection, Me.PageFooterSection1})
        Me.PageSettings.Landscape = False
        Me.PageSettings.Margins.Bottom = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Left = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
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
        Me.Width = New Telerik.Reporting.Drawing.Unit(19.47089958190918R, Telerik.Reporting.Drawing.UnitType.Cm)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()
    End Sub

    Friend WithEvents pageHeader As Telerik.Reporting.PageHeaderSection
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtdate As Telerik.Reporting.TextBox
    Friend WithEvents ReportFooterSection As Telerik.Reporting.ReportFooterSection
    Friend WithEvents PanelDocName As Telerik.Reporting.Panel
    Friend WithEvents txttitle As Telerik.Reporting.TextBox
    Friend WithEvents Panel1 As Telerik.Reporting.Panel
    Friend WithEvents txtstorename As Telerik.Reporting.TextBox
    Friend WithEvents txtsidename As Telerik.Reporting.TextBox
    Friend WithEvents Group1 As Telerik.Reporting.Group
    Friend WithEvents GroupFooterSection1 As Telerik.Reporting.GroupFooterSection
    Friend WithEvents GroupHeaderSection1 As Telerik.Reporting.GroupHeaderSection
    Friend WithEvents lblcode As Telerik.Reporting.TextBox
    Friend WithEvents lblpartno As Telerik.Reporting.TextBox
    Friend WithEvents lblitemname As Telerik.Reporting.TextBox
    Friend WithEvents lblnettotal As Telerik.Reporting.TextBox
    Friend WithEvents lblqty As Telerik.Reporting.TextBox
    Friend WithEvents txtcode As Telerik.Reporting.TextBox
    Friend WithEvents txtpartno As Telerik.Reporting.TextBox
    Friend WithEvents txtitemname As Telerik.Reporting.TextBox
    Friend WithEvents txtnettotal As Telerik.Reporting.TextBox
    Friend WithEvents Panel11 As Telerik.Reporting.Panel
    Friend WithEvents PanelRemarks As Telerik.Reporting.Panel
    Friend WithEvents TextBox5 As Telerik.Reporting.TextBox
    Friend WithEvents txtremarks As Telerik.Reporting.TextBox
    Friend WithEvents txtduedate As Telerik.Reporting.TextBox
    Friend WithEvents TextBox1 As Telerik.Reporting.TextBox
    Friend WithEvents PageFooterSection1 As Telerik.Reporting.PageFooterSection
    Friend WithEvents pageInfoTextBox As Telerik.Reporting.TextBox
    Friend WithEvents currentTimeTextBox As Telerik.Reporting.TextBox
End Class
