''' <summary>
''' Builds a one-page, portrait A4 Telerik notice of a deducted amount with fixed labels and
''' placeholder text. The parameterized constructor first lays out the report, then binds a one-row
''' empty view so the detail band prints once. It then overwrites the variable text boxes with the
''' date, company, the deducted amount as figures and words, the invoice list, the total amount and
''' the supplier details. The parameterless constructor leaves the designer values in place.
''' </summary>
Public Class RptTaxesDiscountDocument
    Inherits Telerik.Reporting.Report
    ''' <summary>
    ''' This is the only band; every text box is placed in it, so the whole notice fits in about
    ''' 10.35 cm of page height.
    ''' </summary>
    Friend WithEvents detail As Telerik.Reporting.DetailSection
    Friend WithEvents txtcompanyname As Telerik.Reporting.TextBox
    ''' <summary>
    ''' The constructor assigns a ready-made string here, so the box's own numeric format is
    ''' bypassed.
    ''' </summary>
    Friend WithEvents txtdiscountamount As Telerik.Reporting.TextBox
    Friend WithEvents TextBox3 As Telerik.Reporting.TextBox
    Friend WithEvents txtcompanynameandaddress As Telerik.Reporting.TextBox
    Friend WithEvents txtdate As Telerik.Reporting.TextBox
    Friend WithEvents TextBox6 As Telerik.Reporting.TextBox
    Friend WithEvents txtlawtext As Telerik.Reporting.TextBox
    Friend WithEvents txtInvoicesAmount As Telerik.Reporting.TextBox
    Friend WithEvents TextBox8 As Telerik.Reporting.TextBox
    Friend WithEvents txtsourceinvoiceno As Telerik.Reporting.TextBox
    Friend WithEvents TextBox10 As Telerik.Reporting.TextBox
    Friend WithEvents txtTafkit As Telerik.Reporting.TextBox
    Friend WithEvents TextBox2 As Telerik.Reporting.TextBox
    Friend WithEvents txtclientaddress As Telerik.Reporting.TextBox
    Friend WithEvents txtclientname As Telerik.Reporting.TextBox
    Friend WithEvents TextBox12 As Telerik.Reporting.TextBox
    Friend WithEvents TextBox13 As Telerik.Reporting.TextBox
    Friend WithEvents txttaxesregno As Telerik.Reporting.TextBox
    Friend WithEvents TextBox14 As Telerik.Reporting.TextBox
    Friend WithEvents txttaxesfileno As Telerik.Reporting.TextBox
    Friend WithEvents txtfootertext As Telerik.Reporting.TextBox

    <System.Diagnostics.DebuggerNonUserCode()> _
    Private Sub InitializeComponent()
        Dim StyleRule1 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule2 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule3 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Dim StyleRule4 As Telerik.Reporting.Drawing.StyleRule = New Telerik.Reporting.Drawing.StyleRule()
        Me.detail = New Telerik.Reporting.DetailSection()
        Me.txtcompanyname = New Telerik.Reporting.TextBox()
        Me.txtdiscountamount = New Telerik.Reporting.TextBox()
        Me.TextBox3 = New Telerik.Reporting.TextBox()
        Me.txtcompanynameandaddress = New Telerik.Reporting.TextBox()
        Me.txtdate = New Telerik.Reporting.TextBox()
        Me.TextBox6 = New Telerik.Reporting.TextBox()
        Me.txtlawtext = New Telerik.Reporting.TextBox()
        Me.txtInvoicesAmount = New Telerik.Reporting.TextBox()
        Me.TextBox8 = New Telerik.Reporting.TextBox()
        Me.txtsourceinvoiceno = New Telerik.Reporting.TextBox()
        Me.TextBox10 = New Telerik.Reporting.TextBox()
        Me.txtTafkit = New Telerik.Reporting.TextBox()
        Me.TextBox2 = New Telerik.Reporting.TextBox()
        Me.txtclientaddress = New Telerik.Reporting.TextBox()
        Me.txtclientname = New Telerik.Reporting.TextBox()
        Me.TextBox12 = New Telerik.Reporting.TextBox()
        Me.TextBox13 = New Telerik.Reporting.TextBox()
        Me.txttaxesregno = New Telerik.Reporting.TextBox()
        Me.TextBox14 = New Telerik.Reporting.TextBox()
        Me.txttaxesfileno = New Telerik.Reporting.TextBox()
        Me.txtfootertext = New Telerik.Reporting.TextBox()
        CType(Me, System.ComponentModel.ISupportInitialize).BeginInit()
        ' 
        ' detail
        ' 
        Me.detail.Height = New Telerik.Reporting.Drawing.Unit(10.354497909545898D, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.detail.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.txtcompanyname, Me.txtdiscountamount, Me.TextBox3, Me.txtcompanynameandaddress, Me.txtdate, Me.TextBox6, Me.txtlawtext, Me.txtInvoicesAmount, Me.TextBox8, Me.txtsourceinvoiceno, Me.TextBox10, Me.txtTafkit, Me.TextBox2, Me.txtclientaddress, Me.txtclientname, Me.TextBox12, Me.TextBox13, Me.txttaxesregno, Me.TextBox14, Me.txttaxesfileno, Me.txtfootertext})
        Me.detail.Name = "detail"
        Me.detail.Style.BorderColor.Default = System.Drawing.Color.Gray
        Me.detail.Style.BorderStyle.Default = Telerik.Reporting.Drawing.BorderType.None
        Me.detail.Style.BorderWidth.Default = New Telerik.Reporting.Drawing.Unit(1.0D, Telerik.Reporting.Drawing.UnitType.Pixel)
        ' 
        ' txtcompanyname
        ' 
        Me.txtcompanyname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.28042346239089966D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.32645514607429504D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcompanyname.Name = "txtcompanyname"
        Me.txtcompanyname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.560848236083984D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcompanyname.Style.Color = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.txtcompanyname.Style.Font.Bold = True
        Me.txtcompanyname.Style.Font.Name = "Arial"
        Me.txtcompanyname.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(12.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtcompanyname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtcompanyname.Value = "مؤسسة النموذج للخدمات"
        ' 
        ' txtdiscountamount
        ' 
        Me.txtdiscountamount.Format = "{0:N2}"
        Me.txtdiscountamount.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(12.226456642150879D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(4.526454925537109D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdiscountamount.Name = "txtdiscountamount"
        Me.txtdiscountamount.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(4.0468907356262207D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdiscountamount.Style.Font.Name = "Arial"
        Me.txtdiscountamount.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdiscountamount.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox3
        ' 
        Me.TextBox3.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.32645606994629D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(4.526454925537109D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox3.Name = "TextBox3"
        Me.TextBox3.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5148153305053711D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox3.Style.Font.Bold = True
        Me.TextBox3.Style.Font.Name = "Arial"
        Me.TextBox3.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox3.Value = "بأنها قد قد قامت بخصم مبلغ "
        ' 
        ' txtcompanynameandaddress
        ' 
        Me.txtcompanynameandaddress.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.28042346239089966D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(3.2486772537231445D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcompanynameandaddress.Name = "txtcompanynameandaddress"
        Me.txtcompanynameandaddress.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(19.069314956665039D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.112697958946228D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtcompanynameandaddress.Style.Font.Bold = True
        Me.txtcompanynameandaddress.Style.Font.Name = "Arial"
        Me.txtcompanynameandaddress.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtcompanynameandaddress.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtcompanynameandaddress.Value = "تقر مؤسسة النموذج للخدمات" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "عنوان : 10 طريق النموذج - مبنى المثال"
        ' 
        ' txtdate
        ' 
        Me.txtdate.Format = "{0}"
        Me.txtdate.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(11.826455116271973D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.5264551639556885D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdate.Name = "txtdate"
        Me.txtdate.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(6.3468894958496094D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtdate.Style.Font.Name = "Simplified Arabic"
        Me.txtdate.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtdate.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox6
        ' 
        Me.TextBox6.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(18.226455688476562D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(2.5264551639556885D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox6.Name = "TextBox6"
        Me.TextBox6.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(1.61481511592865D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox6.Style.Font.Bold = True
        Me.TextBox6.Style.Font.Name = "Arial"
        Me.TextBox6.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox6.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox6.Value = " تــاريـخ : "
        ' 
        ' txtlawtext
        ' 
        Me.txtlawtext.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.2410054206848145D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.0264551639556885D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtlawtext.Name = "txtlawtext"
        Me.txtlawtext.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(7.4121694564819336D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.3000001907348633D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtlawtext.Style.Font.Bold = True
        Me.txtlawtext.Style.Font.Name = "Arial"
        Me.txtlawtext.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtlawtext.Style.TextAlign = Telerik.Reporting.Drawing.HorizontalAlign.Center
        Me.txtlawtext.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtlawtext.Value = "إشعار بخصم ضرائب طبقاً للقانون" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "رقم 9 لسنة 2005م"
        ' 
        ' txtInvoicesAmount
        ' 
        Me.txtInvoicesAmount.Format = "{0:N2}"
        Me.txtInvoicesAmount.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.052910052239894867D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(5.3264546394348145D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtInvoicesAmount.Name = "txtInvoicesAmount"
        Me.txtInvoicesAmount.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(6.6645498275756836D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtInvoicesAmount.Style.Font.Name = "Arial"
        Me.txtInvoicesAmount.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtInvoicesAmount.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox8
        ' 
        Me.TextBox8.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.7705702781677246D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(5.3264546394348145D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox8.Name = "TextBox8"
        Me.TextBox8.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.0000002384185791D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox8.Style.Font.Bold = True
        Me.TextBox8.Style.Font.Name = "Arial"
        Me.TextBox8.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox8.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox8.Value = "البالغ قيمتها :"
        ' 
        ' txtsourceinvoiceno
        ' 
        Me.txtsourceinvoiceno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(8.8236808776855469D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(5.3264546394348145D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsourceinvoiceno.Name = "txtsourceinvoiceno"
        Me.txtsourceinvoiceno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(8.0496644973754883D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtsourceinvoiceno.Style.Font.Name = "Arial"
        Me.txtsourceinvoiceno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtsourceinvoiceno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox10
        ' 
        Me.TextBox10.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.926456451416016D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(5.326455116271973D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox10.Name = "TextBox10"
        Me.TextBox10.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.9148154258728027D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox10.Style.Font.Bold = True
        Me.TextBox10.Style.Font.Name = "Arial"
        Me.TextBox10.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox10.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox10.Value = "من قيمة الفواتير أرقام :"
        ' 
        ' txtTafkit
        ' 
        Me.txtTafkit.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.052910052239894867D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(4.526454925537109D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtTafkit.Name = "txtTafkit"
        Me.txtTafkit.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(12.120435714721679D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtTafkit.Style.Font.Name = "Arial"
        Me.txtTafkit.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtTafkit.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox2
        ' 
        Me.TextBox2.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(17.426454544067383D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.9264554977416992D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.4148163795471191D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox2.Style.Font.Bold = True
        Me.TextBox2.Style.Font.Name = "Arial"
        Me.TextBox2.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox2.Value = "ملف ضريبى رقم :"
        ' 
        ' txtclientaddress
        ' 
        Me.txtclientaddress.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.05291005223989487D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.1264553070068359D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtclientaddress.Name = "txtclientaddress"
        Me.txtclientaddress.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(6.6645498275756836D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtclientaddress.Style.Font.Name = "Arial"
        Me.txtclientaddress.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtclientaddress.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' txtclientname
        ' 
        Me.txtclientname.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(8.8236818313598633D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.1264553070068359D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtclientname.Name = "txtclientname"
        Me.txtclientname.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(8.9908332824707031D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtclientname.Style.Font.Name = "Arial"
        Me.txtclientname.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtclientname.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox12
        ' 
        Me.TextBox12.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(6.7705702781677246D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.1264553070068359D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox12.Name = "TextBox12"
        Me.TextBox12.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.0000002384185791D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox12.Style.Font.Bold = True
        Me.TextBox12.Style.Font.Name = "Arial"
        Me.TextBox12.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox12.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox12.Value = "ومقرها :"
        ' 
        ' TextBox13
        ' 
        Me.TextBox13.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(17.867626190185547D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.1264557838439941D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox13.Name = "TextBox13"
        Me.TextBox13.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(2.0000002384185791D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox13.Style.Font.Bold = True
        Me.TextBox13.Style.Font.Name = "Arial"
        Me.TextBox13.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox13.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox13.Value = "من السادة :"
        ' 
        ' txttaxesregno
        ' 
        Me.txttaxesregno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(8.8236818313598633D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(7.7264547348022461D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttaxesregno.Name = "txttaxesregno"
        Me.txttaxesregno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(7.4496665000915527D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttaxesregno.Style.Font.Name = "Arial"
        Me.txttaxesregno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txttaxesregno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' TextBox14
        ' 
        Me.TextBox14.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(16.326456069946289D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(7.7264552116394043D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox14.Name = "TextBox14"
        Me.TextBox14.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(3.5148153305053711D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.TextBox14.Style.Font.Bold = True
        Me.TextBox14.Style.Font.Name = "Arial"
        Me.TextBox14.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.TextBox14.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.TextBox14.Value = "رقم التسجيل الضريبى رقم :"
        ' 
        ' txttaxesfileno
        ' 
        Me.txttaxesfileno.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(0.052910052239894867D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(6.9264550209045411D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttaxesfileno.Name = "txttaxesfileno"
        Me.txttaxesfileno.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(17.320434570312501D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(0.5999998450279236D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txttaxesfileno.Style.Font.Name = "Arial"
        Me.txttaxesfileno.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txttaxesfileno.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        ' 
        ' txtfootertext
        ' 
        Me.txtfootertext.Location = New Telerik.Reporting.Drawing.PointU(New Telerik.Reporting.Drawing.Unit(12.726455688476563D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(8.5264558792114258D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtfootertext.Name = "txtfootertext"
        Me.txtfootertext.Size = New Telerik.Reporting.Drawing.SizeU(New Telerik.Reporting.Drawing.Unit(7.1148157119750977D, Telerik.Reporting.Drawing.UnitType.Cm), New Telerik.Reporting.Drawing.Unit(1.1999996900558472D, Telerik.Reporting.Drawing.UnitType.Cm))
        Me.txtfootertext.Style.Font.Bold = True
        Me.txtfootertext.Style.Font.Name = "Arial"
        Me.txtfootertext.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(10.0D, Telerik.Reporting.Drawing.UnitType.Point)
        Me.txtfootertext.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.txtfootertext.Value = "وستقوم الشركة بتوريدها للمأمورية المذكورة." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "المدة : الأولى / ال" & "ثانية / الثالثة / الرابعة."
        ' 
        ' RptTaxesDiscountDocument
        ' 
        Me.Culture = New System.Globalization.CultureInfo("ar-EG")
        Me.Items.AddRange(New Telerik.Reporting.ReportItemBase() {Me.detail})
        Me.PageSettings.Landscape = False
        Me.PageSettings.Margins.Bottom = New Telerik.Reporting.Drawing.Unit(0.5D, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Left = New Telerik.Reporting.Drawing.Unit(0.5D, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Right = New Telerik.Reporting.Drawing.Unit(0.5D, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.Margins.Top = New Telerik.Reporting.Drawing.Unit(0.5D, Telerik.Reporting.Drawing.UnitType.Cm)
        Me.PageSettings.PaperKind = System.Drawing.Printing.PaperKind.A4
        Me.Style.BackgroundColor = System.Drawing.Color.White
        StyleRule1.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Title")})
        StyleRule1.Style.Color = System.Drawing.Color.Black
        StyleRule1.Style.Font.Bold = True
        StyleRule1.Style.Font.Italic = False
        StyleRule1.Style.Font.Name = "Tahoma"
        StyleRule1.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(20.0D, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule1.Style.Font.Strikeout = False
        StyleRule1.Style.Font.Underline = False
        StyleRule2.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Caption")})
        StyleRule2.Style.Color = System.Drawing.Color.Black
        StyleRule2.Style.Font.Name = "Tahoma"
        StyleRule2.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0D, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule2.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        StyleRule3.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("Data")})
        StyleRule3.Style.Font.Name = "Tahoma"
        StyleRule3.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0D, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule3.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        StyleRule4.Selectors.AddRange(New Telerik.Reporting.Drawing.ISelector() {New Telerik.Reporting.Drawing.StyleSelector("PageInfo")})
        StyleRule4.Style.Font.Name = "Tahoma"
        StyleRule4.Style.Font.Size = New Telerik.Reporting.Drawing.Unit(11.0D, Telerik.Reporting.Drawing.UnitType.Point)
        StyleRule4.Style.VerticalAlign = Telerik.Reporting.Drawing.VerticalAlign.Middle
        Me.StyleSheet.AddRange(New Telerik.Reporting.Drawing.StyleRule() {StyleRule1, StyleRule2, StyleRule3, StyleRule4})
        Me.Width = New Telerik.Reporting.Drawing.Unit(19.894180297851563D, Telerik.Reporting.Drawing.UnitType.Cm)
        CType(Me, System.ComponentModel.ISupportInitialize).EndInit()

    End Sub

    ''' <summary>
    ''' Sets no data source and no values, so the report shows only the designer's fixed and
    ''' placeholder text.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Telerik Report Designer.
        InitializeComponent()
    End Sub

    ''' <summary>
    ''' InvoicesDiscount feeds both the figures line and the words line, while InvoicesAmount feeds
    ''' only its figures box. The Supplier parameters fill the client boxes.
    ''' </summary>
    Public Sub New(ByVal DocDate As Integer, ByVal CompanyName As String, ByVal CompanyAddress As String, ByVal SourcesInvoicesTxt As String, ByVal InvoicesDiscount As Decimal, ByVal InvoicesAmount As Decimal, ByVal LargeCoinName As String, ByVal SmallCoinName As String, ByVal SupplierName As String, ByVal SupplierAddress As String, ByVal SupplierTaxesFileNo As String, ByVal SupplierTaxesRegNo As String)
        MyBase.New()

        'This call is required by the Telerik Report Designer.
        InitializeComponent()


        '----Create empty datatable to associate with a new record----
        Dim dt As New DataTable
        ' The detail section renders once per data row, so this single empty row makes the notice
        ' print exactly once; with no rows nothing would print.
        dt.Rows.Add(dt.NewRow)
        Me.DataSource = dt.DefaultView
        '-------------------------------------------------------------

        txtdate.Value = SoftexEngine.Softex_Library_Variables_and_Routines.getdate(DocDate)
        ' These assignments must follow InitializeComponent, which creates the text boxes and sets
        ' the placeholder text they replace.
        txtcompanyname.Value = CompanyName
        ' The designer's two-line text is rebuilt from the parameters, and Environment.NewLine
        ' keeps the line break.
        txtcompanynameandaddress.Value = "تقر " & CompanyName & Environment.NewLine & " ومقرها : " & CompanyAddress
        ' The value is already a string, so the designer's {0:N2} format does not apply. With
        ' "##,##.00", 1234.5 gives "1,234.50" and zero gives ".00".
        txtdiscountamount.Value = Format(InvoicesDiscount, "##,##.00") & " " & LargeCoinName
        ' The amount goes in as text with exactly two decimals, e.g. 1234.5 becomes "1234.50".
        txtTafkit.Value = SoftexEngine.TafModule.caltaf(Format(InvoicesDiscount, "0.00"), LargeCoinName, SmallCoinName)
        txtsourceinvoiceno.Value = SourcesInvoicesTxt
        ' Uses the same format as the discount, so 5000 gives "5,000.00" followed by the currency
        ' name.
        txtInvoicesAmount.Value = Format(InvoicesAmount, "##,##.00") & " " & LargeCoinName
        txtclientname.Value = SupplierName
        txtclientaddress.Value = SupplierAddress
        txttaxesfileno.Value = SupplierTaxesFileNo
        txttaxesregno.Value = SupplierTaxesRegNo

    End Sub
End Class
