' Fills an invoice report from a document serial and its line table: client details come from a
' client lookup, totals come from the document record, and the line table becomes the report's
' data source. The constructor must run InitializeComponent first, then fill the header fields,
' then bind the detail rows.
Imports Telerik.Reporting
Imports SoftexLangEngine.LanguageManager
Imports SoftexEngine
Partial Public Class GalvazoInvoice
    Inherits Telerik.Reporting.Report

    Public Sub New(ByVal DocSerial As Integer, ByVal TblData As DataTable, ByVal InvoiceNo As Integer, ByVal ClientCode As Integer, ByVal DocDate As Integer, ByVal StoreName As String)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        txtdate.Value = Softex_Library_Variables_and_Routines.getdate(DocDate).ToShortDateString
        txtinvoiceno.Value = InvoiceNo
        'Client Info
        Using ClientAccount As New ClientAccount(0)

            With ClientAccount.GetQuickInfo_NoExHandling(ClientCode)
                txtclientname.Value = "الإسم: " & .Name
                txtperson.Value = "الشخص المسئول: " & .Person
                txtphone.Value = .Phone
                txtaddress.Value = "العنوان: " & .Address
                txtclientserial.Value = .Serial

            End With
        End Using

        lbladditions.Value = Softex_IndustryLocalization_Setup_Class.GetDocuments_Additions_FieldTitle
        'DocInfo
        txtstorename.Value = StoreName
        With DocumentAccount_Base.GetdocumentDataObject(DocSerial, True, False)
            txtsalesman.Value = Data_Handling_Modules.GetDataBySerial(.salesman, OfflineStorageModule.GetSalesMenTbl(), "name")
            txtcostcenter.Value = Data_Handling_Modules.GetDataBySerial(.cc, OfflineStorageModule.GetEntitiesTbl(SystemEnums.EnumEntityType.CostCenter, False), "name")
            txtremarks.Value = .remarks
            ' Amount is shown with the in-line discount added back, and the item discount field
            ' sums in-line and document discounts.
            txtamount.Value = Format((.amount + .InLinediscount), "0,0.00")
            txtsalestaxes.Value = Format(.salestaxes, "0,0.00")
            txttaxesdiscount.Value = Format(.OnDocTaxesDiscount, "0,0.00")
            txtitemdiscount.Value = Format((.InLinediscount + .discount), "0,0.00")
            txtadditions.Value = Format(.additions, "0,0.00")
            ' Net leaves out InLinediscount. For example, amount 1000, taxes 140, taxes discount
            ' 10, discount 50 and additions 20 give 1100.
            Dim net As Decimal = ((.amount + .salestaxes) - (.OnDocTaxesDiscount) - .discount) + .additions
            txtnet.Value = Format(net, "0,0.00")
            txtcaltaf.Value = "الإجمالى " & TafModule.caltaf(Format(net, "0.0"), SharedFunctions.LocalCoinName, "قرش") '0.0 to round 3 numbers after comma to 1 after it to get 2 after it .. are u lost ?

            ' This guard prevents division by zero. When it fails, the percentage field keeps its
            ' designer value. For example, additions 50 on an amount of 1000 shows 5.0.
            If .additions <> 0 AndAlso .amount <> 0 Then
                Dim Precent As Decimal = (.additions / .amount) * 100
                txtadditionsPrecentage.Value = Precent.ToString("0.0")
            End If

        End With

        Dim dtUnique As DataTable
        dtUnique = Softex_Library_Variables_and_Routines.GetUniqueTable(TblData, "salestaxes")
        ' The main tax rate is set only when the salestaxes lookup returns exactly one row. With
        ' mixed rates the field is left unset.
        If dtUnique.Rows.Count = 1 Then
            'to set the main taxes precentage and date start
            txtsalestaxesmainprecentage.Value = Format(dtUnique.Rows(0).Item("salestaxes"), "0.00")
            'to set the main taxes precentage and date end
        End If


        'Data
        Me.DataSource = TblData.DefaultView
    End Sub


End Class
