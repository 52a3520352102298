Imports MC_Shared
Imports Xunit

''' <summary>
''' An inner transfer between two stores of the test's own, through DocumentAccount_Base against the
''' SQL Server stand-in: posted as a voucher (header, line, the move out of the sending store), then
''' approved into the receiving store and disapproved again, and repriced at the cost of the stock it
''' leaves. Each job holds a transaction open while it writes some rows (the remark, the new prices)
''' through a connection of their own.
''' </summary>
<Collection("Lang")>
Public Class AccountTransferTests

    ''' <summary>4 pieces at Price sent from FromStore to ToStore, posted as the transfer screen does (store is the receiving store, sidecode the sending one); its serial.</summary>
    Private Shared Function Transfer(ByVal Item As Integer, ByVal FromStore As Integer, ByVal ToStore As Integer, ByVal Price As Decimal, Optional ByVal PackSize As Decimal = 1D) As Integer
        Return Posted(Function(Cn, Tr)
                          Dim Doc As Integer = DocumentAccount_Base.AddEditDocumentinTrans(0, 11, DocumentAccount_Base.GetNextCode(SystemEnums.EnumDocTypes.Inner_Transfer, ToStore, Tr), SystemEnums.EnumDocTypes.Inner_Transfer, ToStore, FromStore, 4D * Price, 0D, 0D, 0D, "", User, "transfer", 0, 0,
                                                                                           True, 0, 0, 0D, 0D, 0D, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, "", "", 0D, 0, 0D, 0D)
                          ItemAccount.AddITemDocInTrans(Item, 4D, 0D, Price, Doc, 0D, "", 0D, 0D, "", Cn, Tr, 1D, 0, 0, 0, 0, "", "", "")
                          ItemAccount.AddItemMoveInTrans(Item, 11, FromStore, 0D, 4D, Price, Doc, 0, SystemEnums.EnumDocTypes.Inner_Transfer, 0D, "", 0D, "", 0D, 0D, "", 0D, 0D, Cn, Tr, 0, PackSize, 0, 0, 0, 0, 0, 0, 0, "", "", "")
                          Return Doc
                      End Function)
    End Function

    <Fact>
    Public Sub An_inner_transfer_is_approved_into_the_receiving_store_and_disapproved()
        Start()
        Dim FromStore As Integer = NewKey(), ToStore As Integer = NewKey(), Item As Integer = NewItem(NewKey())
        Move(Item, 10, FromStore, 10D, 0D, 2D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, FromStore, 1, 20D))
        Dim Doc As Integer = Transfer(Item, FromStore, ToStore, 2D)
        Dim Stock = Function(Store As Integer)
                        Using Acc As New ItemAccount(Item)
                            Return Acc.GetBalanceInStockOnDate(New SoftexEngine.OptionalParameters.OptionalInteger(False, 0), Store, False).Qty
                        End Using
                    End Function
        Assert.False(DocumentAccount_Base.IsDocument_Approved_NoExceptionHandling(Doc))

        ' Approving twice posts the 4 pieces into ToStore once.
        Assert.True(DocumentAccount_Base.ApproveInnerTransferDocument(Doc, ToStore, User))
        Assert.True(DocumentAccount_Base.ApproveInnerTransferDocument(Doc, ToStore, User))
        Assert.Equal(4D, Stock(ToStore))
        Assert.Equal(6D, Stock(FromStore))
        Assert.True(DocumentAccount_Base.IsDocument_Approved_NoExceptionHandling(Doc))
        Assert.Equal(2, DocumentAccount_Base.GetDocRemarksDataTable(Doc).Rows.Count)

        ' Disapproval takes the incoming rows back; the goods stay out of FromStore, pending.
        Assert.True(DocumentAccount_Base.DisApproveInnerTransferDocument(Doc, ToStore, User))
        Assert.Equal(0D, Stock(ToStore))
        Assert.Equal(6D, Stock(FromStore))
        Assert.False(DocumentAccount_Base.IsDocument_Approved_NoExceptionHandling(Doc))
        Assert.Equal(3, DocumentAccount_Base.GetDocRemarksDataTable(Doc).Rows.Count)
    End Sub

    <Fact>
    Public Sub UpdateInventoryOutDocument_InTrans_prices_a_transfer_at_the_average_cost()
        Start()
        Dim FromStore As Integer = NewKey(), Item As Integer = NewItem(NewKey())
        Move(Item, 10, FromStore, 10D, 0D, 2D, NewDocument(SystemEnums.EnumDocTypes.Purchase_Invoice, 10, FromStore, 1, 20D))
        ' Sent at 5 a piece; the stock it leaves cost 2 a piece, so the voucher is worth 8.
        Dim Doc As Integer = Transfer(Item, FromStore, NewKey(), 5D)
        Assert.True(DocumentAccount_Base.UpdateInventoryOutDocument_InTrans(Doc, SystemEnums.EnumPricingPolicy.AVG_Price_Policy))
        Assert.Equal(2D, Amount("select price from itemmoves where document=@d and qtyout<>0", P("@d", Doc)))
        Assert.Equal(8D, Amount("select amount from documents where serial=@d", P("@d", Doc)))
        ' Sent in packs of 2, the pieces keep their cost of 2 a piece.
        Dim Packs As Integer = Transfer(Item, FromStore, NewKey(), 5D, 2D)
        Assert.True(DocumentAccount_Base.UpdateInventoryOutDocument_InTrans(Packs, SystemEnums.EnumPricingPolicy.AVG_Price_Policy))
        Assert.Equal(8D, Amount("select amount from documents where serial=@d", P("@d", Packs)))
    End Sub

End Class
