Partial Class Report3
    Inherits Telerik.Reporting.Report

    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents pageFooterSection1 As Telerik.Reporting.PageFooterSection
    Friend WithEvents ReportHeaderSection1 As Telerik.Reporting.ReportHeaderSection
    Friend WithEvents ReportFooterSection1 As Telerik.Reporting.ReportFooterSection
    Friend WithEvents Group1 As Telerik.Reporting.Group
    Friend WithEvents GroupFooterSection1 As Telerik.Reporting.GroupFooterSection
    Friend WithEvents GroupHeaderSection1 As Telerik.Reporting.GroupHeaderSection
    Friend WithEvents RepTitle As Telerik.Reporting.TextBox
    Friend WithEvents txtEnd As Telerik.Reporting.TextBox
    Friend WithEvents txtDate As Telerik.Reporting.TextBox
    Friend WithEvents txtPageNumber As Telerik.Reporting.TextBox
    Friend WithEvents TextBox4 As Telerik.Reporting.TextBox
    Friend WithEvents CustomGroup As Telerik.Reporting.Group
    Friend WithEvents CustomGroupFooter As Telerik.Reporting.GroupFooterSection
    Friend WithEvents CustomGroupHeader As Telerik.Reporting.GroupHeaderSection
    Private Sub InitializeComponent()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.pageFooterSection1 = New Telerik.Reporting.PageFooterSection()
        Me.txtDate = New Telerik.Reporting.TextBox()
        Me.txtPageNumber = New Telerik.Reporting.TextBox()
        Me.TextBox4 = New Telerik.Reporting.TextBox()
        Me.ReportHeaderSection1 = New Telerik.Reporting.ReportHeaderSection()
        Me.RepTitle = New Telerik.Reporting.TextBox()
        Me.ReportFooterSection1 = New Telerik.Reporting.ReportFooterSection()
        Me.txtEnd = New Telerik.Reporting.TextBox()
        Me.Group1 = New Telerik.Reporting.Group()
        Me.GroupFooterSection1 = New Telerik.Reporting.GroupFooterSection()
        Me.GroupHeaderSection1 = New Telerik.Reporting.GroupHeaderSection()
        Me.CustomGroup = New Telerik.Reporting.Group()
        Me.CustomGroupHeader = New Telerik.Reporting.GroupHeaderSection()
        Me.CustomGroupFooter = New Telerik.Reporting.GroupFooterSection()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        '
        'detail
        '
        Me.detail.Height = New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.detail.KeepTogether = True
        Me.detail.Name = "detail"
        '
        'pageFooterSection1
        '
        Me.pageFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.pageFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtDate, Me.txtPageNumber, Me.TextBox4})
        Me.pageFooterSection1.Name = "pageFooterSection1"
        '
        'txtDate
        '
        Me.txtDate.Culture = New System.Globalization.CultureInfo("en-US")
        Me.txtDate.Dock = System.Windows.Forms.DockStyle.Left
        Me.txtDate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtDate.Name = "txtDate"
        Me.txtDate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtDate.Style.Font.Name = "Verdana"
        Me.txtDate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtDate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtDate.Value = "=now()"
        '
        'txtPageNumber
        '
        Me.txtPageNumber.Dock = System.Windows.Forms.DockStyle.Right
        Me.txtPageNumber.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(23.099998474121094R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtPageNumber.Name = "txtPageNumber"
        Me.txtPageNumber.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(5.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtPageNumber.Style.Font.Name = "Verdana"
        Me.txtPageNumber.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(8.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtPageNumber.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        '
        'TextBox4
        '
        Me.TextBox4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TextBox4.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(5.0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox4.Name = "TextBox4"
        Me.TextBox4.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(18.099998474121094R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox4.Style.Color = System.Drawing.Color.Gray
        Me.TextBox4.Style.Font.Name = "Verdana"
        Me.TextBox4.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(9.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox4.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.TextBox4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox4.Value = "Sample Vendor Ltd           www.sample-vendor.example"
        '
        'ReportHeaderSection1
        '
        Me.ReportHeaderSection1.Height = New Telerik.Reporting.Drawing.Unit(0.9999998807907104R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.ReportHeaderSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.RepTitle})
        Me.ReportHeaderSection1.Name = "ReportHeaderSection1"
        '
        'RepTitle
        '
        Me.RepTitle.Dock = System.Windows.Forms.DockStyle.Top
        Me.RepTitle.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.RepTitle.Name = "RepTitle"
        Me.RepTitle.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(28.100000381469727R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.RepTitle.Style.BorderStyle.Bottom = Telerik.Reporting.Drawing.BorderType.Solid
        Me.RepTitle.Style.BorderStyle.Top = Telerik.Reporting.Drawing.BorderType.Solid
        Me.RepTitle.Style.Font.Bold = True
        Me.RepTitle.Style.Font.Name = "Arial"
        Me.RepTitle.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.RepTitle.Style.Font.Underline = True
        Me.RepTitle.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.RepTitle.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.RepTitle.Value = ""
        '
        'ReportFooterSection1
        '
        Me.ReportFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(1.0999999046325684R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.ReportFooterSection1.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtEnd})
        Me.ReportFooterSection1.Name = "ReportFooterSection1"
        '
        'txtEnd
        '
        Me.txtEnd.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.txtEnd.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.39999985694885254R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtEnd.Name = "txtEnd"
        Me.txtEnd.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(28.100000381469727R, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtEnd.Style.Font.Bold = True
        Me.txtEnd.Style.Font.Name = "Verdana"
        Me.txtEnd.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0R, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtEnd.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txtEnd.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtEnd.Value = ""
        '
        'Group1
        '
        Me.Group1.GroupFooter = Me.GroupFooterSection1
        Me.Group1.GroupHeader = Me.GroupHeaderSection1
        Me.Group1.Name = "Group1"
        '
        'GroupFooterSection1
        '
        Me.GroupFooterSection1.Height = New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.GroupFooterSection1.KeepTogether = True
        Me.GroupFooterSection1.Name = "GroupFooterSection1"
        '
        'GroupHeaderSection1
        '
        Me.GroupHeaderSection1.Height = New Telerik.Reporting.Drawing.Unit(0.699999988079071R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.GroupHeaderSection1.KeepTogether = True
        Me.GroupHeaderSection1.Name = "GroupHeaderSection1"
        Me.GroupHeaderSection1.PrintOnEveryPage = True
        '
        'CustomGroup
        '
        Me.CustomGroup.GroupFooter = Me.CustomGroupFooter
        Me.CustomGroup.GroupHeader = Me.CustomGroupHeader
        Me.CustomGroup.Name = "CustomGroup"
        '
        'CustomGroupHeader
        '
        Me.CustomGroupHeader.Height = New Telerik.Reporting.Drawing.Unit(0.8399999737739563R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.CustomGroupHeader.Name = "CustomGroupHeader"
        Me.CustomGroupHeader.Style.Visible = False
        '
        'CustomGroupFooter
        '
        Me.CustomGroupFooter.Height = New Telerik.Reporting.Drawing.Unit(1.0780001878738403R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.CustomGroupFooter.Name = "CustomGroupFooter"
        Me.CustomGroupFooter.Style.Visible = False
        '
        'Report3
        '
        Me.Groups.AddRange(New Telerik.Reporting.Group() {Me.Group1, Me.CustomGroup})
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.GroupHeaderSection1, Me.GroupFooterSection1, Me.detail, Me.pageFooterSection1, Me.ReportHeaderSection1, Me.ReportFooterSection1, Me.CustomGroupHeader, Me.CustomGroupFooter})
        Me.PageSettings.Landscape = True
        Me.PageSettings.Margins.Bottom = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Left = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Right = New Telerik.Reporting.Drawing.Unit(1.0R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Top = New Telerik.Reporting.Drawing.Unit(0.5R, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.Style.BackgroundColor = System.Drawing.Color.White
        Me.UnitOfMeasure = Telerik.Reporting.Drawing.UnitType.Cm
        Me.Width = New Telerik.Reporting.Drawing.Unit(28.100000381469727R, Telerik.Reporting.Drawing.UnitType.Cm)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

End Class
