Imports System.Data.SqlClient
Imports MC_Shared
Imports Xunit

''' <summary>
''' Vouchers through DocumentAccount_Base against the SQL Server stand-in: a sales invoice posted
''' with its header, line, serial number and client move, read back, paid and remarked; its delete
''' with what it posted, refused when other entries are tied to it; its cost on the FIFO and average
''' policies; the POS tills' balances over such vouchers; the unit sale price SharedSalesCode builds.
''' </summary>
<Collection("Lang")>
Public Class AccountVoucherTests

    ''' <summary>A sales invoice of 4 pieces at 25 to Client, posted as the sales screen does; its serial.</summary>
    Private Shared Function SalesInvoice(ByVal Store As Integer, ByVal Client As Integer, ByVal Item As Integer, ByVal Day As Integer) As Integer
        ' Posts the invoice in the order the later asserts rely on. It takes the next code inside
        ' the transaction, then writes the header, the move out of the store, the serial number,
        ' and the client's debit. The 100 on the header matches 4 × 25 on the move and the 100
        ' debited to the client.
        Return Posted(Function(Cn, Tr)
                          ' Numbering is read through Tr, so it sees the same transaction. For a
                          ' store key made fresh by the test this gives 1, and the first test
                          ' checks that the next one is 2.
                          Dim Code As Integer = DocumentAccount_Base.GetNextCode(SystemEnums.EnumDocTypes.Sales_Invoice, Store, Tr)
                          ' Day + 30 is taken as the due date; for an invoice on day 30 the header
                          ' reads back a duedate of 60.
                          Dim Doc As Integer = DocumentAccount_Base.AddEditDocumentinTrans(0, Day, Code, SystemEnums.EnumDocTypes.Sales_Invoice, Store, Client, 100D, 0D, 0D, 0D, "first order", User, "client", 0, 0,
                                                                                           True, 0, 0, 0D, 0D, 0D, Day + 30, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, "", "", 0D, 0, 0D, 0D)
                          ' A quantity out of 4 at 25 a piece takes the sold goods out of Store
                          ' against Doc.
                          ItemAccount.AddItemMoveInTrans(Item, Day, Store, 0D, 4D, 25D, Doc, 0, SystemEnums.EnumDocTypes.Sales_Invoice, 0D, "", 0D, "", 0D, 0D, "", 0D, 0D, Cn, Tr, 0, 1D, 0, 0, 0, 0, 0, 0, 0, "", "", "")
                          ' The spaces around the serial do not survive: the first test reads the
                          ' details back as "SN-" & Doc with none.
                          DocumentAccount_Base.AddItemSerialNo_of_Document_inTrans(Doc, Item, " SN-" & Doc & " ", Cn, Tr)
                          ' Debits the client 100 under the SalesDocument code; payments credited
                          ' later are set against this to give the unpaid amount.
                          ClientAccount.AddCMoveInTrans(Client, Day, Doc, 0, "invoice", 100D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0)
                          Return Doc
                      End Function)
    End Function

    <Fact>
    Public Sub DocumentAccount_posts_a_sales_invoice_and_reads_it_back()
        Start()
        Dim K As Integer = NewKey(), Store As Integer = NewKey()
        Dim Client As Integer = NewClient("Client " & K), Item As Integer = NewItem(K)
        ' The invoice is dated day 30 in a store of its own, so its code is 1.
        Dim Doc As Integer = SalesInvoice(Store, Client, Item, 30)
        Assert.Equal(2, DocumentAccount_Base.GetNextCode(SystemEnums.EnumDocTypes.Sales_Invoice, Store))
        ' A cash payment of 60 credited on day 31 against the same serial becomes the voucher's
        ' second client move.
        Posted(Function(Cn, Tr) ClientAccount.AddCMoveInTrans(Client, 31, Doc, 0, "paid", 0D, 60D, 0D, 0D, SystemEnums.EnumCmovesCodes.CashPayment, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0))
        Using D As New DocumentAccount_Base(Doc)
            Assert.Equal(1, D.DocHeader.Code)
            Assert.Equal(100D, D.DocHeader.Net)
            Assert.True(D.DocHeader.HasMovement)
            Assert.Equal(4D, CDec(D.GetDetailsRows.Rows.Cast(Of DataRow).Single()("qty")))
            Assert.Equal("SN-" & Doc, CStr(D.GetDocumentSNs.Rows(0)("details")))
            ' 100 debited less 60 paid leaves 40 unpaid.
            Assert.Equal(40D, D.GetSalesDocUnpaidAmount)
            ' The invoice's own client move plus the payment gives two rows.
            Assert.Equal(2, D.GetClientInvoicePaymentDetails.Rows.Count)
            Assert.True(D.AffectInventory)
        End Using
        ' Reads the header as a plain data object; its on-document payments include the 60 paid on
        ' day 31.
        Dim Header As DocumentAccount_Base.ObjDocumentBasicData = DocumentAccount_Base.GetdocumentDataObject(Doc, True, False)
        Assert.Equal(60D, Header.OnDocPayments)
        Assert.Equal(60, Header.duedate)
        ' A remark serial of 0 adds a new remark, the only one on this voucher.
        Assert.True(DocumentAccount_Base.AddEditDocRemarksRecord(0, Doc, User, "called the client"))
        Assert.Equal("called the client", CStr(DocumentAccount_Base.GetDocRemarksDataTable(Doc).Rows.Cast(Of DataRow).Single()("details")))
        ' An edit rewrites the header in place.
        Posted(Function(Cn, Tr) DocumentAccount_Base.AddEditDocumentinTrans(Doc, 30, 1, SystemEnums.EnumDocTypes.Sales_Invoice, Store, Client, 120D, 0D, 0D, 0D, "", User, "client", 0, 0,
                                                                          True, 0, 0, 0D, 0D, 0D, 60, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, "", "", 0D, 0, 0D, 0D))
        ' A fresh instance reads the header again, so it shows the rewritten net of 120 rather
        ' than the first 100.
        Assert.Equal(120D, New DocumentAccount_Base(Doc).DocHeader.Net)
    End Sub

    <Fact>
    Public Sub Deleting_a_voucher_takes_what_it_posted_unless_other_entries_are_tied_to_it()
        Start()
        Dim K As Integer = NewKey(), Store As Integer = NewKey()
        Dim Client As Integer = NewClient("Client " & K), Item As Integer = NewItem(K)
        Dim Doc As Integer = SalesInvoice(Store, Client, Item, 40)
        ' The document type given must match the voucher's: asking to delete this sales invoice as
        ' a sales return refuses and removes nothing.
        Assert.False(DocumentAccount_Base.DeleteDocument(Doc, SystemEnums.EnumDocTypes.Sales_Return, User, ""))
        Assert.True(DocumentAccount_Base.DeleteDocument(Doc, SystemEnums.EnumDocTypes.Sales_Invoice, User, ""))
        ' Each entry ends with the key column, so appending "=@d" builds a count per table:
        ' header, item moves, serial numbers and client moves. Each must be empty after the
        ' delete.
        For Each T As String In {"documents where serial", "itemmoves where document", "serialno where document", "cmoves where document"}
            Assert.Equal(0, CInt(Scalar("select count(*) from " & T & "=@d", P("@d", Doc))))
        Next
        ' A second entry of the voucher's own kind tied to it: the user is told, nothing goes.
        Dim Tied As Integer = SalesInvoice(Store, Client, Item, 41)
        ' A second client move on Tied, with code 0 rather than the SalesDocument code, is the
        ' extra entry tied to the voucher.
        Posted(Function(Cn, Tr) ClientAccount.AddCMoveInTrans(Client, 41, Tied, 0, "adjusted", 10D, 0D, 0D, 0D, 0, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0))
        ' Boxes gathers what is shown to the user while it is in scope; the refused delete must
        ' show exactly one message.
        Using Boxes As New AccountMessages
            Assert.False(DocumentAccount_Base.DeleteDocument(Tied, SystemEnums.EnumDocTypes.Sales_Invoice, User, ""))
            Assert.Single(Boxes.Shown)
        End Using
        ' Nothing is removed: the header, the single item move, and both client moves (the
        ' invoice's and the adjustment) remain.
        Assert.Equal(1, CInt(Scalar("select count(*) from documents where serial=@d", P("@d", Tied))))
        Assert.Equal(1, CInt(Scalar("select count(*) from itemmoves where document=@d", P("@d", Tied))))
        Assert.Equal(2, CInt(Scalar("select count(*) from cmoves where document=@d", P("@d", Tied))))
    End Sub

    <Fact>
    Public Sub A_vouchers_cost_follows_the_pricing_policy()
        Start()
        Dim Store As Integer = NewKey(), Item As Integer = NewItem(NewKey())
        ' Two purchases build up the stock: 10 pieces at 2 on day 10, then 10 at 4 on day 11.
        Move(Item, 10, Store, 10D, 0D, 2D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, Store, 1, 20D))
        Move(Item, 11, Store, 10D, 0D, 4D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 11, Store, 1, 40D))
        Dim Sale As Integer = NewDocument(SystemEnums.EnumDocTypes.Sales_Invoice, 12, Store, 1, 150D)
        ' The sale on day 12 takes out 15 pieces, more than the first lot of 10, so FIFO has to
        ' reach into the second lot.
        Move(Item, 12, Store, 0D, 15D, 10D, Sale)
        ' FIFO: 10 at 2 and 5 at 4 (40, from a unit price of 4 places); average: 15 at 3 (45).
        Assert.Equal(40D, Math.Round(DocumentAccount_Base.GetTotalFIFOPriceOnDateforSpecificDocument(Sale), 2))
        ' Average cost is (10×2 + 10×4) / 20 = 3 a piece, so 15 pieces cost 45.
        Assert.Equal(45D, DocumentAccount_Base.GetTotalAvgPriceOnDateforSpecificDocument(Sale))
        ' Sets the d_stock_policy key; the active-policy method below follows it and gives the
        ' FIFO figure.
        Start("d_stock_policy", "fifo")
        Assert.Equal(40D, Math.Round(DocumentAccount_Base.GetTotalCostOnDateforSpecificDocumentBasedonActivePolicy(Sale), 2))
        ' With the key switched to avg, the same method gives the average figure instead.
        Start("d_stock_policy", "avg")
        Assert.Equal(45D, DocumentAccount_Base.GetTotalCostOnDateforSpecificDocumentBasedonActivePolicy(Sale))
    End Sub

    <Fact>
    Public Sub POS_Account_gives_each_tills_open_vouchers_and_cash_balances()
        Start()
        Dim K As Integer = NewKey(), Store As Integer = NewKey()
        Dim Client As Integer = NewClient("Client " & K)
        ' Two tills belong to the same client. Till has status 1 and Idle has status 0, so Idle's
        ' voucher of 30 must stay out of every figure asked for Till.
        Dim Till As Integer = InsertRow("Pos", "Name", "Till " & K, "Status", 1, "Client", Client, "Branch", 0)
        Dim Idle As Integer = InsertRow("Pos", "Name", "Idle " & K, "Status", 0, "Client", Client, "Branch", 0)
        NewDocument(SystemEnums.EnumDocTypes.Inner_Sales, 10, Store, Client, 30D, True, Idle, 5D)
        ' The two vouchers on Till are 100 on day 10 and 50 on day 11. The 20 given with the first
        ' shows later as credit: cash is 150 − 20 = 130 and the credit balance is 20.
        For Each V As (Doc As Integer, Amount As Decimal) In {(NewDocument(SystemEnums.EnumDocTypes.Inner_Sales, 10, Store, Client, 100D, True, Till, 20D), 100D),
                                                              (NewDocument(SystemEnums.EnumDocTypes.Inner_Sales, 11, Store, Client, 50D, True, Till), 50D)}
            ' Each voucher gets a SalesDocument client move for its own amount.
            Posted(Function(Cn, Tr) ClientAccount.AddCMoveInTrans(Client, 10, V.Doc, 0, "till", V.Amount, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0))
        Next
        ' Open vouchers through day 11 for this client on Till add to 100 + 50 = 150; Idle's
        ' voucher is not counted.
        Assert.Equal(150D, CDec(POS_Account.GetPos_OpenVouchersBalances_OverClients(Till, 11).Select("client=" & Client)(0)("Invoices")))
        ' Cash in the till: the vouchers less what was left unpaid on credit.
        Assert.Equal(130D, CDec(POS_Account.GetPOSCashBalancesDataTable(SystemEnums.EnumStatus.Active, Till, 11).Rows.Cast(Of DataRow).Single()("balance")))
        ' Within a shift, what is left on credit and what was paid by card on vouchers not yet taken to a safe (DocumentsView).
        Assert.Equal(20D, CDec(POS_Account.GetPOSUnPaid_ClientCredit_BalancesDataTable(SystemEnums.EnumStatus.Active, Till, 11).Select("serial=" & Till)(0)("balance")))
        ' Tills of any status, but only the one asked for.
        Assert.Equal(20D, CDec(POS_Account.GetPOSUnPaid_ClientCredit_BalancesDataTable(SystemEnums.EnumStatus.ShowAll, Till, 11).Rows.Cast(Of DataRow).Single()("balance")))
        ' A day-12 voucher of 40 on Till carries a card number, a holder and 40 near the end of
        ' the call. That 40 is what the card balance for day 12 shows.
        Posted(Function(Cn, Tr) DocumentAccount_Base.AddEditDocumentinTrans(0, 12, DocumentAccount_Base.GetNextCode(SystemEnums.EnumDocTypes.Inner_Sales, Store, Tr), SystemEnums.EnumDocTypes.Inner_Sales, Store, Client, 40D, 0D, 0D, 0D, "", User, "", 0, 0,
                                                                          True, Till, 0, 0D, 0D, 0D, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 1, "4111", "card holder", 0D, 0, 40D, 0D))
        Assert.Equal(40D, CDec(POS_Account.GetPOSVisaBalancesDataTable(SystemEnums.EnumStatus.Active, Till, 12).Select("serial=" & Till)(0)("balance")))
        ' The client's last POS sale is the last voucher.
        Assert.Equal(40D, ClientAccount.GetPOSQuickInfo(Client).LastAmount)
        ' Across shifts, the cash already taken to a safe is out of the till.
        Posted(Function(Cn, Tr) SafeAccount.AddSafeMoveInTrans(0, NewKey(), 11, 100D, 0D, User, "till cash", 1, 0, 0, 1, 0, 0, "", Till, 0, 0, 1D, Cn, Tr, 0, 0, 0, "", ""))
        ' The setup key name is "K" followed by the enum's number; setting it to "1" turns on
        ' balances that run across shifts.
        Start("K" & CInt(SoftexSetupKeys.EnumSoftexKeyValue.Enable_PosMachine_Continous_Cross_Shifts_Balances), "1")
        ' With cross-shift balances on, the 100 moved to the safe comes out of the till's cash:
        ' 130 − 100 = 30.
        Assert.Equal(30D, CDec(POS_Account.GetPOSCashBalancesDataTable(SystemEnums.EnumStatus.Active, Till, 11).Rows.Cast(Of DataRow).Single()("balance")))
        ' The credit balance stays at 20; the safe move does not touch it.
        Assert.Equal(20D, CDec(POS_Account.GetPOSUnPaid_ClientCredit_BalancesDataTable(SystemEnums.EnumStatus.Active, Till, 11).Select("serial=" & Till)(0)("balance")))
    End Sub

    <Fact>
    Public Sub SharedSalesCode_prices_a_sold_line_with_the_discounts_and_tax_chosen()
        Start()
        Dim Store As Integer = NewKey(), Item As Integer = NewItem(NewKey())
        ' A line of 90 a piece after a discount of 10, taxed 15%, on a voucher of 1000 with 100 off.
        Dim Doc As Integer = Posted(Function(Cn, Tr) DocumentAccount_Base.AddEditDocumentinTrans(0, 50, 1, SystemEnums.EnumDocTypes.Sales_Invoice, Store, 1, 1000D, 0D, 100D, 0D, "", User, "", 0, 0,
                                                                                               True, 0, 0, 0D, 0D, 0D, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, "", "", 0D, 0, 0D, 0D))
        ' One piece at 90, with 15 and two values of 10 in the discount and tax places, on the
        ' voucher of 1000 with 100 off.
        Dim Line As Integer = Posted(Function(Cn, Tr) ItemAccount.AddItemMoveInTrans(Item, 50, Store, 0D, 1D, 90D, Doc, 0, 0, 15D, "", 0D, "", 10D, 10D, "", 0D, 0D, Cn, Tr, 0, 1D, 0, 0, 0, 0, 0, 0, 0, "", "", ""))
        ' The field expression is built on the alias "i", passed as the last argument of
        ' GetSalesPriceField, so the query names the table with that alias.
        Dim PriceOf = Function(Field As String) Amount("select " & Field & " from itemmoves i where i.serial=@s", P("@s", Line))
        ' 113.5 equals 90 plus the line discount of 10 plus 15% of 90 (13.5).
        Assert.Equal(113.5D, PriceOf(SharedSalesCode.GetSalesPriceField(False, False, False, False, False, False, True, "i")))
        ' 100 is the piece before its discount of 10.
        Assert.Equal(100D, PriceOf(SharedSalesCode.GetSalesPriceField(True, False, False, False, False, False, False, "i")))
        ' 81 is 90 less the voucher's share of 100/1000 = 10%, that is 90 − 9.
        Assert.Equal(81D, PriceOf(SharedSalesCode.GetSalesPriceField(True, False, False, False, True, True, False, "i")))
        ' On ItemTransView too the tax is one piece's, however many are sold.
        Dim Three As Integer = Posted(Function(Cn, Tr) ItemAccount.AddItemMoveInTrans(Item, 50, Store, 0D, 3D, 90D, Doc, 0, 0, 15D, "", 0D, "", 10D, 10D, "", 0D, 0D, Cn, Tr, 0, 1D, 0, 0, 0, 0, 0, 0, 0, "", "", ""))
        ' The view form takes no alias. With three pieces sold the result is still 113.5, the
        ' one-piece figure.
        Assert.Equal(113.5D, Amount("select " & SharedSalesCode.GetSalesPriceFieldOnItemTransView(False, False, False, False, False, False, True) & " from itemtransview where serial=@s", P("@s", Three)))
    End Sub

End Class
