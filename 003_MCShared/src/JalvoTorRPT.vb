' Fills an invoice report: the constructor writes the date, number and formatted amounts into the
' header, looks up the client's name, address and serial, and binds the line-item table as the
' report's data source.
Imports Telerik.Reporting
Imports Telerik.Reporting.Drawing
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Partial Public Class JalvoTorRPT
    Inherits Telerik.Reporting.Report

    Public Sub New(TblData As DataTable, InvoiceNo As Integer, ClientCode As Integer, DocDate As Integer, Total As Decimal, SalesTaxesTotal As Decimal, Discounts As Decimal, Additions As Decimal)
        InitializeComponent()

        txtdate.Value = getdate(DocDate).ToShortDateString
        txtinvoiceno.Value = InvoiceNo
        ' Net is Total + Additions - Discounts + SalesTaxesTotal; for example 1000 + 50 - 100 +
        ' 140 gives "1,090.00".
        txtnet.Value = Format(Total + Additions - Discounts + SalesTaxesTotal, "#,0.00")
        txtdiscount.Value = Format(Discounts, "#,0.00")
        txtsalestaxes.Value = Format(SalesTaxesTotal, "#,0.00")
        txtadditions.Value = Format(Additions, "#,0.00")
        txttotal.Value = Format(Total, "#,0.00")
        ' The same net is formatted again with "0.00", so no thousands separator reaches caltaf.
        txtcaltaf.Value = "المبلغ : " & caltaf(Format(Total + Additions - Discounts + SalesTaxesTotal, "0.00"), SharedFunctions.LocalCoinName, "قرش")

        Using TclientDtl As New ClientAccount(0)
            With TclientDtl.GetQuickInfo_NoExHandling(ClientCode)
                txtclientdata.Value = .Name
                ' The address goes on a second line only when it is not empty.
                If .Address.Length > 0 Then txtclientdata.Value &= Environment.NewLine & .Address
                txtclientcode.Value = .Serial
            End With
        End Using

        ' Rows come from the table's DefaultView, so any sort or filter set on that view carries
        ' into the report.
        DataSource = TblData.DefaultView
    End Sub
End Class
