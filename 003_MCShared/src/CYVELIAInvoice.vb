' Builds a printable invoice report in a single constructor from a data table of lines, header
' values and totals. It first sets up the header logo: it resolves a stored picture, caches it as
' a file under temp\docs, and resizes the page header to fit. It then applies the footer,
' sales-tax, remarks and column visibility rules from the flags and setup keys. Finally it writes
' the formatted totals and client fields and binds the table's default view as the report data
' source.
Imports System.Data.SqlClient
Imports Telerik.Reporting.Drawing
Partial Public Class CYVELIAInvoice
    Inherits Telerik.Reporting.Report

    Public Sub New(ByVal DocName As String, _
                    ByVal TblData As DataTable, _
                    ByVal MoveDate As Integer, _
                    ByVal StoreName As String, _
                    ByVal SideName As String, _
                    ByVal ItemsTotal As Decimal, _
                    ByVal SalesTaxesTotal As Decimal, _
                    ByVal Discount As Decimal, _
                    ByVal Additions As Decimal, _
                    ByVal Remarks As String, _
                    ByVal ShowSalesTaxes As Boolean, _
                    ByVal ShowLogoOnPageHeader As Boolean, _
                    ByVal ShowFooterText As Boolean, _
                    ByVal Token As String, _
                    ByVal ClientAddress As String, _
                    ByVal ClientPhone As String)
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Using GP As New GenericPic
            Dim GenericPicFilePath As String = GP.GetGenericPicServerNow(SystemEnums.EnumGenericPicType.StoreDocumentHeader, 4)
            ' An empty result means there is no stored header picture, so the Else branch removes
            ' the logo and its space.
            If GenericPicFilePath.Length > 0 Then
                ' The cache file name is the returned path with \, / and : turned into dots,
                ' followed by the digits 4 and 0. For example, "a\b.png" becomes "a.b.png40".
                GenericPicFilePath = Application.StartupPath & "\temp\docs\" & _
                                        GenericPicFilePath.Replace("\", ".").Replace("/", ".").Replace(":", ".") & _
                                        4 & _
                                        0
                ' The picture bytes are fetched and written only when no cached file exists yet,
                ' so later invoices read the file from disk.
                If Not System.IO.File.Exists(GenericPicFilePath) Then
                    Using ms As New System.IO.MemoryStream(GP.GetGenericPic(SystemEnums.EnumGenericPicType.StoreDocumentHeader, 4).pic)
                        SoftexEngine.Softex_Library_Variables_and_Routines.WriteMemoryStreamToFile(ms, GenericPicFilePath)
                    End Using
                End If

                Using OnScreenImage1 As System.IO.MemoryStream = SoftexEngine.Softex_Library_Variables_and_Routines.GetMemStreamFromFile(GenericPicFilePath)
                    Dim OnScreenBMP1 As Bitmap
                    ' Copying into a new Bitmap means the report image no longer depends on the
                    ' stream after the Using blocks dispose it.
                    Using SourceImage1 As Image = Image.FromStream(OnScreenImage1)
                        OnScreenBMP1 = New Bitmap(SourceImage1)
                    End Using
                    Dim ImageHeight = OnScreenBMP1.Height
                    ' Taller images are capped at 200 pixels.
                    If ImageHeight > 200 Then ImageHeight = 200
                    ' The designer logo height is swapped for the image height. For example, a 3
                    ' cm header with a 1 cm logo and a 150 px image becomes 2 cm plus 150 px.
                    Me.pageHeader.Height = Me.pageHeader.Height.Subtract(Me.logoimage.Height)
                    Me.pageHeader.Height = Me.pageHeader.Height.Add(New Unit(ImageHeight, UnitType.Pixel))
                    Me.logoimage.Height = New Unit(ImageHeight, UnitType.Pixel)
                    Me.logoimage.Value = OnScreenBMP1
                End Using
            Else
                Me.logoimage.Visible = False
                ' A 1x1 placeholder bitmap is set on the hidden logo, and the logo's height is
                ' then taken out of the header.
                Me.logoimage.Value = New Bitmap(1, 1)
                Me.pageHeader.Height = Me.pageHeader.Height.Subtract(Me.logoimage.Height)
            End If
        End Using

        If ShowFooterText Then
            Me.txtfooter.Value = "Head office: 1 Example Street, Sample District, Sample City" & _
            Environment.NewLine & _
            "TEL\FAX: 55500001 - 55500002- 55500003 - 55500004" & _
            Environment.NewLine & _
            "Branch: 13 Example Street, Sample District, Sample City" & _
            Environment.NewLine & _
            "TEL\FAX: 55500005"
            If SoftexSetupCode.CheckKey("footerheight") Then
                ' Val reads the leading number of the setup value in centimetres, and non-numeric
                ' text gives 0.
                Me.PageFooterSection.Height = New Unit(Val(SoftexSetupCode.GetKeyValue("footerheight")), UnitType.Cm)
            End If
        Else
            Me.PageFooterSection.Visible = False
        End If


        ' Hides both the per-line and total sales-tax fields, although the tax still counts in the
        ' net amount below.
        If Not ShowSalesTaxes Then
            lblsalestaxes.Visible = False
            lblsalestaxesmount.Visible = False
            txtsalestaxes.Visible = False
            txtsalestaxesamount.Visible = False
            lbltotalsalestaxes.Visible = False
            txtsalestaxesamounttotal.Visible = False
            lblitemstotalplussalestaxes.Visible = False
            txtitemstotalplussalestaxes.Visible = False
        End If
        ' The remarks panel is hidden when the text is blank or only whitespace, and the report
        ' footer shrinks by the panel height. Remarks must not be Nothing, because Trim is called
        ' on it.
        If Remarks.Trim.Length = 0 Then
            Me.PanelRemarks.Visible = False
            Me.ReportFooterSection.Height = Me.ReportFooterSection.Height.Subtract(Me.PanelRemarks.Height)
        Else
            txtremarks.Value = Remarks
        End If
        txttoken.Value = Token

        'remove partno and code
        If Not SoftexSetupCode.CheckKey("ShowPartnoInInvoices") Then
            Me.lblpartno.Visible = False
            Me.txtpartno.Visible = False
        End If
        If Not SoftexSetupCode.CheckKey("ShowCodeInInvoices") Then
            Me.lblcode.Visible = False
            Me.txtcode.Visible = False
        End If
        'show sales taxes in the total panel only
        If SoftexSetupCode.CheckKey("ShowSalesTaxesTotalOnly") Then
            Me.lblsalestaxes.Visible = False
            Me.txtsalestaxes.Visible = False

            Me.lblsalestaxesmount.Visible = False
            Me.txtsalestaxesamount.Visible = False

            Me.lblnettotal.Visible = False
            Me.txtnettotal.Visible = False

        End If

        ' Amounts use the "##,##0.00" pattern, so 1234.5 is shown as "1,234.50".
        Me.txttotalitems.Value = Format(ItemsTotal, "##,##0.00")
        Me.txtsalestaxesamounttotal.Value = Format(SalesTaxesTotal, "##,##0.00")

        Me.txtitemstotalplussalestaxes.Value = Format(ItemsTotal + SalesTaxesTotal, "##,##0.00")

        Me.txtdiscount.Value = Format(Discount, "##,##0.00")
        Me.txtadditions.Value = Format(Additions, "##,##0.00")
        ' The net is items plus additions plus taxes minus discount. For example, 100 + 5 + 14 −
        ' 10 gives "109.00".
        Me.txtnet.Value = Format((ItemsTotal + Additions + SalesTaxesTotal) - Discount, "##,##0.00")
        Me.txttitle.Value = DocName
        ' MoveDate is an integer that is turned into a date by getdate. Each header value gets a
        ' ": " prefix so it reads after its label.
        Me.txtedate.Value = ": " & SoftexEngine.Softex_Library_Variables_and_Routines.getdate(MoveDate).ToShortDateString
        Me.txteclientname.Value = ": " & SideName
        Me.txtephone.Value = ": " & ClientPhone
        Me.txteaddress.Value = ": " & ClientAddress
        'The report can be bound to a data source by assigning a value to the DataSource property. 
        'Use the DataMember property to specify a table in the data source (it is ignored if the data source is a single table - e.g. DataTable).
        Me.DataSource = TblData.DefaultView

    End Sub

End Class
