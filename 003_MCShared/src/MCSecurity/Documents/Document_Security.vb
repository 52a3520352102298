' Answers, for a document type, whether the current user may operate, manage files, view, delete,
' edit, add new, or see price and value columns. Each shared function is a Select Case that turns
' the type into one numeric id and returns checksec's answer for that id, with a few types routed
' to ImportingModule_Security instead. The functions share no state and can be called in any
' order. Operate, manage-files, view, add-new and price-columns take the EnumDocTypes value, while
' delete and edit take a raw Integer code, so callers must pass the matching form.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Namespace MCSecurity.Documents
Public Class Document_Security

    ''' <summary>
    ''' Each listed type has its own id, so changing one type's operate right means changing only
    ''' its Case. For example, Sales_Invoice passes 401 to checksec and returns whatever checksec
    ''' returns for 401. Any type without a Case, such as Importing_SupplierPurchaseInvoice, gets
    ''' False without calling checksec.
    ''' </summary>
    Public Shared Function UserCanOperate(ByVal DocType As SystemEnums.EnumDocTypes) As Boolean
        ' The Try turns any exception from checksec into a logged False, so a failing lookup
        ' denies access rather than reaching the caller.
        Try
            Select Case DocType
                Case SystemEnums.EnumDocTypes.Custom_Doc_1
                    Return checksec(824)
                Case SystemEnums.EnumDocTypes.Items_In_Doc
                    Return checksec(395)
                Case SystemEnums.EnumDocTypes.Items_Out_Doc
                    Return checksec(396)
                Case SystemEnums.EnumDocTypes.Inner_Transfer
                    Return checksec(397)
                Case SystemEnums.EnumDocTypes.Purchase_Invoice
                    Return checksec(398)
                Case SystemEnums.EnumDocTypes.Purchase_Return
                    Return checksec(399)
                Case SystemEnums.EnumDocTypes.Service_Purchase_Document
                    Return checksec(400)
                Case SystemEnums.EnumDocTypes.Sales_Invoice
                    Return checksec(401)
                Case SystemEnums.EnumDocTypes.Sales_Return
                    Return checksec(402)
                Case SystemEnums.EnumDocTypes.Inner_Purchases
                    Return checksec(403)
                Case SystemEnums.EnumDocTypes.Inner_Sales
                    Return checksec(404)
                Case SystemEnums.EnumDocTypes.Purchasing_Order
                    Return checksec(405)
                Case SystemEnums.EnumDocTypes.Sales_Order
                    Return checksec(406)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Request_Out_To_Factory
                    Return checksec(810)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory
                    Return checksec(115)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store
                    Return checksec(118)
                Case SystemEnums.EnumDocTypes.Production_from_Factory_to_Store
                    Return checksec(116)
                Case SystemEnums.EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store
                    Return checksec(119)
                Case SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station
                    Return checksec(120)
                Case SystemEnums.EnumDocTypes.Material_In_From_Outer_Station
                    Return checksec(407)
                Case SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance
                    Return checksec(408)
                Case SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory
                    Return checksec(117)
                Case SystemEnums.EnumDocTypes.Items_Conversion_And_Processing_Document
                    Return checksec(577)
                Case SystemEnums.EnumDocTypes.SalesOfferRequest
                    Return checksec(736)
                Case SystemEnums.EnumDocTypes.SalesOffer
                    Return checksec(742)
                ' Denying by default means a newly added enum member stays blocked here until it
                ' gets its own Case and id.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            ' The full exception text, stack included, is passed to LogError before the function
            ' denies access.
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Mirrors UserCanOperate case for case with a separate block of ids, mostly 554 to 570.
    ''' Custom_Doc_1, Raw_Materials_Request_Out_To_Factory, Items_Conversion_And_Processing_Document
    ''' and the two sales offer types have their own ids outside that block.
    ''' </summary>
    Public Shared Function UserCanManageFiles(ByVal DocType As SystemEnums.EnumDocTypes) As Boolean
        Try
            Select Case DocType
                Case SystemEnums.EnumDocTypes.Custom_Doc_1
                    Return checksec(826)
                Case SystemEnums.EnumDocTypes.Items_In_Doc
                    Return checksec(554)
                Case SystemEnums.EnumDocTypes.Items_Out_Doc
                    Return checksec(555)
                Case SystemEnums.EnumDocTypes.Inner_Transfer
                    Return checksec(556)
                Case SystemEnums.EnumDocTypes.Purchase_Invoice
                    Return checksec(557)
                Case SystemEnums.EnumDocTypes.Purchase_Return
                    Return checksec(558)
                Case SystemEnums.EnumDocTypes.Service_Purchase_Document
                    Return checksec(559)
                Case SystemEnums.EnumDocTypes.Sales_Invoice
                    Return checksec(560)
                Case SystemEnums.EnumDocTypes.Sales_Return
                    Return checksec(561)
                Case SystemEnums.EnumDocTypes.Inner_Purchases
                    Return checksec(562)
                Case SystemEnums.EnumDocTypes.Inner_Sales
                    Return checksec(563)
                Case SystemEnums.EnumDocTypes.Purchasing_Order
                    Return checksec(564)
                Case SystemEnums.EnumDocTypes.Sales_Order
                    Return checksec(565)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Request_Out_To_Factory
                    Return checksec(813)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory
                    Return checksec(566)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store
                    Return checksec(567)
                Case SystemEnums.EnumDocTypes.Production_from_Factory_to_Store
                    Return checksec(568)
                Case SystemEnums.EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store
                    Return checksec(569)
                ' The three outer-station types are refused outright and never reach checksec, so
                ' no id setting can grant them file management.
                Case SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station
                    Return False
                Case SystemEnums.EnumDocTypes.Material_In_From_Outer_Station
                    Return False
                Case SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance
                    Return False
                Case SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory
                    Return checksec(570)
                Case SystemEnums.EnumDocTypes.Items_Conversion_And_Processing_Document
                    Return checksec(579)
                Case SystemEnums.EnumDocTypes.SalesOfferRequest
                    Return checksec(737)
                Case SystemEnums.EnumDocTypes.SalesOffer
                    Return checksec(744)
                ' As in UserCanOperate, any type without a Case is denied.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' The view ids mostly run from 409 to 428 in the same order as the operate ids 395 to 408.
    ''' This is the only enum-based function here that handles Importing_SupplierPurchaseInvoice.
    ''' </summary>
    Public Shared Function UserCanView(ByVal DocType As SystemEnums.EnumDocTypes) As Boolean
        Try
            Select Case DocType
                Case SystemEnums.EnumDocTypes.Custom_Doc_1
                    Return checksec(825)
                Case SystemEnums.EnumDocTypes.Items_In_Doc
                    Return checksec(409)
                Case SystemEnums.EnumDocTypes.Items_Out_Doc
                    Return checksec(410)
                Case SystemEnums.EnumDocTypes.Inner_Transfer
                    Return checksec(411)
                Case SystemEnums.EnumDocTypes.Purchase_Invoice
                    Return checksec(412)
                Case SystemEnums.EnumDocTypes.Purchase_Return
                    Return checksec(413)
                Case SystemEnums.EnumDocTypes.Service_Purchase_Document
                    Return checksec(414)
                Case SystemEnums.EnumDocTypes.Sales_Invoice
                    Return checksec(415)
                Case SystemEnums.EnumDocTypes.Sales_Return
                    Return checksec(416)
                Case SystemEnums.EnumDocTypes.Inner_Purchases
                    Return checksec(417)
                Case SystemEnums.EnumDocTypes.Inner_Sales
                    Return checksec(418)
                Case SystemEnums.EnumDocTypes.Purchasing_Order
                    Return checksec(419)
                Case SystemEnums.EnumDocTypes.Sales_Order
                    Return checksec(420)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Request_Out_To_Factory
                    Return checksec(811)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory
                    Return checksec(421)
                Case SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store
                    Return checksec(422)
                Case SystemEnums.EnumDocTypes.Production_from_Factory_to_Store
                    Return checksec(423)
                Case SystemEnums.EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store
                    Return checksec(424)
                Case SystemEnums.EnumDocTypes.Material_Out_to_Outer_Station
                    Return checksec(425)
                Case SystemEnums.EnumDocTypes.Material_In_From_Outer_Station
                    Return checksec(426)
                Case SystemEnums.EnumDocTypes.Outer_Station_Starting_Balance
                    Return checksec(427)
                Case SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory
                    Return checksec(428)
                Case SystemEnums.EnumDocTypes.Items_Conversion_And_Processing_Document
                    Return checksec(578)
                ' This type's view right is decided by ImportingModule_Security instead of a
                ' checksec id. That call sits inside this Try, so its exceptions are also logged
                ' and turned into False.
                Case SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice
                    Return ImportingModule_Security.SecImSupplier_Final_Invoice_ViewData()
                Case SystemEnums.EnumDocTypes.SalesOfferRequest
                    Return checksec(738)
                Case SystemEnums.EnumDocTypes.SalesOffer
                    Return checksec(743)
                ' Any type not listed above, including any future enum member, is denied view.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            LogError(ex.ToString)
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Keyed by an Integer code rather than EnumDocTypes, so the codes in these Cases must agree
    ''' with whatever integer the caller passes. For example, UserCanDelete(3) returns checksec(343)
    ''' and UserCanDelete(11) defers to ImportingModule_Security.
    ''' </summary>
    Public Shared Function UserCanDelete(ByVal DocType As Integer) As Boolean
        Try
            ' There is no Case Else. A code such as 12 matches nothing, so the function ends
            ' without a Return and gives False, the Boolean default.
            Select Case DocType
                Case 101
                    Return checksec(823)
                Case 9
                    Return checksec(66)
                Case 0
                    Return checksec(54)
                Case 1
                    Return checksec(57)
                Case 2
                    Return checksec(63)
                Case 3
                    Return checksec(343)
                Case 4
                    Return checksec(69)
                Case 5
                    Return checksec(72)
                Case 6
                    Return checksec(60)
                Case 50
                    ' Code 50 passes 117, the same number UserCanOperate uses for
                    ' Accessories_Consumptions_to_factory, so a change in checksec for 117 affects
                    ' both.
                    Return checksec(117)
                Case 60
                    Return checksec(120)
                Case 53
                    Return checksec(809)
                Case 51
                    Return checksec(123)
                Case 61
                    Return checksec(126)
                Case 70
                    Return checksec(129)
                Case 90
                    Return checksec(132)
                Case 91
                    Return checksec(135)
                Case 92
                    Return checksec(171)
                Case 7
                    Return checksec(138)
                Case 8
                    Return checksec(141)
                Case 40
                    Return checksec(283)
                Case 41
                    Return checksec(384)
                Case 52
                    Return checksec(328)
                Case 62
                    Return checksec(331)
                Case 10
                    Return checksec(576)
                Case 11
                    ' Code 11 is the only delete code that does not go through checksec.
                    ' UserCanEdit has no Case 11, so code 11 can be deletable but never editable.
                    Return ImportingModule_Security.SecImSupplier_Final_Invoice_DeleteItem()
                Case 21
                    Return checksec(735)
                Case 22
                    Return checksec(741)
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Uses the same integer codes as UserCanDelete, and in most Cases the edit id is one less than
    ''' the delete id; for example, code 0 maps to 53 here and to 54 there. Code 10 breaks that
    ''' pattern, with 294 here and 576 in UserCanDelete.
    ''' </summary>
    Public Shared Function UserCanEdit(ByVal DocType As Integer) As Boolean
        Try
            Select Case DocType
                Case 101
                    Return checksec(822)
                Case 10
                    Return checksec(294)
                Case 9
                    Return checksec(65)
                Case 0
                    Return checksec(53)
                Case 1
                    Return checksec(56)
                Case 2
                    Return checksec(62)
                Case 3
                    Return checksec(342)
                Case 4
                    Return checksec(68)
                Case 5
                    Return checksec(71)
                Case 6
                    Return checksec(59)
                Case 50
                    Return checksec(116)
                Case 60
                    Return checksec(119)
                Case 53
                    Return checksec(808)
                Case 51
                    Return checksec(122)
                Case 61
                    Return checksec(125)
                Case 70
                    Return checksec(128)
                Case 90
                    Return checksec(131)
                Case 91
                    Return checksec(134)
                Case 92
                    Return checksec(170)
                Case 7
                    Return checksec(137)
                Case 8
                    Return checksec(140)
                Case 40
                    Return checksec(282)
                Case 41
                    Return checksec(383)
                Case 52
                    Return checksec(327)
                Case 62
                    Return checksec(330)
                Case 21
                    Return checksec(734)
                Case 22
                    Return checksec(740)
                ' Unmatched codes, including 11, are denied explicitly here, where UserCanDelete
                ' relies on the function's default return.
                Case Else
                    Return False
            End Select
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Covers only seven types. Every other type, including Purchase_Invoice, matches no Case and
    ''' returns the default False.
    ''' </summary>
    Public Shared Function UserCanAddNew(ByVal _DocType As SystemEnums.EnumDocTypes) As Boolean
        ' There is no Try here, so an exception thrown by checksec reaches the caller instead of
        ' becoming False.
        Select Case _DocType
            Case SystemEnums.EnumDocTypes.Custom_Doc_1
                Return checksec(821)
            Case SystemEnums.EnumDocTypes.Sales_Invoice
                Return checksec(67)
            Case SystemEnums.EnumDocTypes.Inner_Sales
                Return checksec(139)
            Case SystemEnums.EnumDocTypes.SalesOfferRequest
                Return checksec(733)
            Case SystemEnums.EnumDocTypes.SalesOffer
                Return checksec(739)
            Case SystemEnums.EnumDocTypes.Sales_Order
                Return checksec(382)
            Case SystemEnums.EnumDocTypes.Raw_Materials_Request_Out_To_Factory
                Return checksec(807)
        End Select
    End Function

    ''' <summary>
    ''' Decides whether a document's price and value columns may be shown. Unlike every other
    ''' function here, it defaults to allowing, so a type with no Case is shown unless it is listed
    ''' below.
    ''' </summary>
    Public Shared Function UserCanViewDocumentPriceandValueColumns(ByVal DocType As SystemEnums.EnumDocTypes) As Boolean
        Select Case DocType
            ' This type's price columns are always hidden, whatever any checksec id says.
            Case SystemEnums.EnumDocTypes.Raw_Materials_Request_Out_To_Factory
                Return False
            Case SystemEnums.EnumDocTypes.Raw_Materials_Out_to_Factory
                Return checksec(471)
            Case SystemEnums.EnumDocTypes.Raw_Materials_Return_From_Factory_To_Store
                Return checksec(472)
            Case SystemEnums.EnumDocTypes.Production_from_Factory_to_Store
                Return checksec(473)
            Case SystemEnums.EnumDocTypes.Damaged_Manufactured_Goods_From_Factory_To_Store
                Return checksec(474)
            Case SystemEnums.EnumDocTypes.Accessories_Consumptions_to_factory
                Return checksec(475)
            ' The six purchase and stock-movement types share one id, 210, so one setting shows or
            ' hides prices for all of them together. For example, both Purchase_Return and
            ' Inner_Transfer return checksec(210).
            Case SystemEnums.EnumDocTypes.Purchase_Invoice,
                 SystemEnums.EnumDocTypes.Purchase_Return,
                 SystemEnums.EnumDocTypes.Items_In_Doc,
                 SystemEnums.EnumDocTypes.Items_Out_Doc,
                 SystemEnums.EnumDocTypes.Inner_Purchases,
                 SystemEnums.EnumDocTypes.Inner_Transfer
                Return checksec(210)
            ' Sales types such as Sales_Invoice and Sales_Order fall here and always show prices.
            ' There is no Try, so checksec exceptions from the Cases above propagate to the
            ' caller.
            Case Else
                Return True
        End Select
    End Function
End Class
End Namespace
