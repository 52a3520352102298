' Supplies translated screen text for inventory vouchers, permission errors, client fields and
' item pricing, grouped into nested classes so callers write paths such as
' MC_Translation.InventoryVouchers.GridColumns.ItemCode(). Each function is Shared and keeps no
' state: it reads the engine-wide Lang value at the moment of the call, matches it against
' English, Arabic or French, and returns the literal for that language. Any other Lang value falls
' through to Keyword_Not_Specified(), so supporting another language means adding a Case to every
' function here. Nothing is cached, so no call order is required and a language switch shows up on
' the next call. Option Strict Off lets implicit narrowing conversions and late binding compile
' anywhere in this file.
Option Strict Off
Imports Microsoft.VisualBasic
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class MC_Translation
    Partial Public Class UserSecurityErrors
        ''' <summary>
        ''' Returns a complete sentence ending in a period, so a caller shows it as is rather than
        ''' appending a report name to it. The text names reports in general, not a specific one.
        ''' </summary>
        Public Shared Function CurrentUserDoesNotHaveRequiredPermissions_View_These_Reports() As String
            ' Lang is read fully qualified on every call instead of once at startup. A caller that
            ' stored the returned string earlier, for example as a form caption, keeps the old
            ' language until it calls this again.
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English
                    Return "Current user does not have required permissions to view required Reports."
                ' The Arabic and accented French literals sit directly in the source. The file's
                ' text encoding must keep them intact; re-saving it in a single-byte code page
                ' would change what these functions return.
                Case Langauges.Arabic
                    Return "المستخدم الحالى لا يملك الصلاحيات اللازمة لمشاهدة هذة التقارير."
                Case Langauges.French
                    Return "Utilisateur actuel n'a pas les autorisations requises pour afficher les rapports requis."
                ' Any Lang value other than the three listed ends up here, including a member
                ' added to Langauges but not handled in this Select. The caller gets whatever
                ' Keyword_Not_Specified() returns rather than an exception.
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Same permission pattern as the reports message, but for a voucher type. The English and
        ''' Arabic texts end in " . . .", so anything a caller appends would appear after the dots.
        ''' </summary>
        Public Shared Function CurrentUserDoesNotHavePermissionToWatchThisVoucherType() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                ' From here on the one-line "Case X : Return" form is used. The colon only
                ' separates two statements on one line, so it behaves exactly like the multi-line
                ' form above.
                Case Langauges.English : Return "Current user does not have permissions to view this type of Vouchers . . ."
                Case Langauges.Arabic : Return "المستخدم الحالى لا يملك صلاحية مشاهدة هذا النوع من المستندات المخزنية . . ."
                Case Langauges.French : Return "Utilisateur actuel ñ'a pas les permissions pour afficher ce type du bons . ."
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    Public Class SecurityCommonText
        ''' <summary>
        ''' Returns a heading-style phrase with no trailing colon or space. A caller that joins it
        ''' to voucher data adds its own separator, for example "Voucher details before delete"
        ''' &amp; ": " &amp; details.
        ''' </summary>
        Public Shared Function VoucherDetailsBeforeDelete() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Voucher details before delete"
                Case Langauges.Arabic : Return "بيانات الإذن قبل الحذف"
                Case Langauges.French : Return "Détails du bon avant la suppression"
                Case Else
                    Return Keyword_Not_Specified()
            End Select

        End Function
    End Class
    ''' <summary>
    ''' Groups voucher wording into four nested classes. Fields holds header and total labels,
    ''' Messages holds lookup-failure texts, GridColumns holds column headers, and KeyWords holds
    ''' prefixes that are joined directly to a value.
    ''' </summary>
    Public Class InventoryVouchers
        Public Class Fields
            ''' <summary>
            ''' Returns the plural "Totals". GridColumns.Total_Only returns the singular "Total"
            ''' with the same Arabic word, so choose between them by the English and French wording
            ''' you need.
            ''' </summary>
            Public Shared Function Table_Summary_Footer_Totals() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Totals"
                    Case Langauges.Arabic : Return "إجمالى"
                    Case Langauges.French : Return "Totaux"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Like most labels in Fields, this text has no trailing colon. A form that shows
            ''' "Voucher Remarks: ..." supplies the colon and space itself.
            ''' </summary>
            Public Shared Function VoucherRemarks() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Voucher Remarks"
                    Case Langauges.Arabic : Return "ملاحظات المستند"
                    Case Langauges.French : Return "Remarques du bon"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' This and the next two functions only return labels. The counts shown beside them are
            ''' computed by the caller; nothing here counts items or pieces.
            ''' </summary>
            Public Shared Function ItemsCount_WithinVoucher() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Voucher Items Count"
                    Case Langauges.Arabic : Return "عدد الأصناف بالإذن"
                    Case Langauges.French : Return "Nombre de produit dans le bon"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Labels a count of items that occur more than once in a voucher. The figure itself
            ''' comes from the calling code.
            ''' </summary>
            Public Shared Function DuplicatedItemsCount_WithinVoucher() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Duplicated Items Count"
                    Case Langauges.Arabic : Return "عدد الأصناف المكررة"
                    Case Langauges.French : Return "Nombre de produits dupliqués"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The slash in "All Items/Pieces Count" is literal display text. No code here splits
            ''' on it.
            ''' </summary>
            Public Shared Function VoucherAllPiecesCount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "All Items/Pieces Count"
                    Case Langauges.Arabic : Return "إجمالى عدد القطع لكل الأصناف"
                    Case Langauges.French : Return "Tous les produits/Nombre de pièces"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' PurchaseVoucher and SalesVoucher return bare nouns with no prefix or trailing space.
            ''' To build "From: Purchase Voucher", combine one of them with a KeyWords prefix.
            ''' </summary>
            Public Shared Function PurchaseVoucher() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Purchase Voucher"
                    Case Langauges.Arabic : Return "مستند شراء"
                    Case Langauges.French : Return "Bon d'achat"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Same shape as PurchaseVoucher. Keep the two in step when rewording, since they name
            ''' the two opposite directions of a voucher.
            ''' </summary>
            Public Shared Function SalesVoucher() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Sales Voucher"
                    Case Langauges.Arabic : Return "مستند بيع"
                    Case Langauges.French : Return "Bon de vente"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns the label only; date formatting of the value beside it is left to the
            ''' caller.
            ''' </summary>
            Public Shared Function DueDate() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Due Date"
                    Case Langauges.Arabic : Return "تاريخ الإستحقاق"
                    Case Langauges.French : Return "Date d'échéance"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Reads "Sales Tax Total". GridColumns.SalesTaxes_Amount reads just "Sales Tax", so
            ''' choose by whether the word "Total" belongs in the label.
            ''' </summary>
            Public Shared Function SalesTaxes_Total() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Sales Tax Total"
                    Case Langauges.Arabic : Return "إجمالى ضريبة مبيعات"
                    Case Langauges.French : Return "Total de la taxe de vente"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Labels tax deductions as a separate figure from SalesTaxes_Total. These are display
            ''' texts only and take no part in any calculation.
            ''' </summary>
            Public Shared Function Tax_Deductions() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Tax Deductions"
                    Case Langauges.Arabic : Return "خصومات ضريبية"
                    Case Langauges.French : Return "Déductions de taxe"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' This and ItemsTotal_AfterInlineDiscount differ in English only by the word "Inline".
            ''' Their Arabic and French texts do not follow that same split, so compare all three
            ''' languages before choosing one.
            ''' </summary>
            Public Shared Function ItemsTotal_AfterDiscount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Items total after Discount"
                    Case Langauges.Arabic : Return "إجمالى قيمة الأصناف بعد خصم الصنف"
                    Case Langauges.French : Return "Valeur totale des Produits après déduction du produit"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English text includes "Inline". The Arabic and French texts speak of the
            ''' discount in general terms.
            ''' </summary>
            Public Shared Function ItemsTotal_AfterInlineDiscount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Items total after Inline Discount"
                    Case Langauges.Arabic : Return "إجمالى قيمة الأصناف بعد الخصم"
                    Case Langauges.French : Return "Valeur totale des Produits Après Discount"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The Arabic text is identical to ItemsDiscountTotalValue's, so in Arabic the two
            ''' labels look the same on screen. Only the English and French differ.
            ''' </summary>
            Public Shared Function Total_InlineDiscounts() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Total Inline Discounts"
                    Case Langauges.Arabic : Return "إجمالى خصومات الأصناف"
                    Case Langauges.French : Return "Réductions totales de produits"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The word "Only" in the method name does not appear in any of the texts, which read
            ''' "Items Total Value" and its translations.
            ''' </summary>
            Public Shared Function ItemsOnlyTotalValue() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Items Total Value"
                    Case Langauges.Arabic : Return "إجمالى قيمة الأصناف"
                    Case Langauges.French : Return "Valeur totale des Produits"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Shares its Arabic text with Total_InlineDiscounts. Its English and French add the
            ''' word "Value".
            ''' </summary>
            Public Shared Function ItemsDiscountTotalValue() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Items Discounts Total Value"
                    Case Langauges.Arabic : Return "إجمالى خصومات الأصناف"
                    Case Langauges.French : Return "Valeur réductions totale des produits"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' In English and French the label names the voucher ("Voucher Net Value"). The number
            ''' shown beside it is supplied by the caller.
            ''' </summary>
            Public Shared Function NetValue_Voucher() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Voucher Net Value"
                    Case Langauges.Arabic : Return "صافى القيمة"
                    Case Langauges.French : Return "Valeur nette du bon"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The method name says Commercial, while the English text says "Trade Discount". When
            ''' tracing a screen label back to its code, search for the displayed text rather than
            ''' the method name.
            ''' </summary>
            Public Shared Function Total_CommercialDiscount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Total Trade Discount"
                    Case Langauges.Arabic : Return "خصم تجارى"
                    Case Langauges.French : Return "Réductions totale du commerce"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' A client label kept under InventoryVouchers.Fields rather than Clients_Fields.
            ''' Callers reach it as MC_Translation.InventoryVouchers.Fields.Client_Code().
            ''' </summary>
            Public Shared Function Client_Code() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Client Code"
                    Case Langauges.Arabic : Return "كود العميل"
                    Case Langauges.French : Return "client code"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English and French texts abbreviate with "Prod.", and the period is part of the
            ''' returned string.
            ''' </summary>
            Public Shared Function ProductionOrder() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Prod. Order"
                    Case Langauges.Arabic : Return "أمر تشغيل"
                    Case Langauges.French : Return "Ordre de prod."
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The slash is literal in all three texts, so the single label covers both payments
            ''' and returns.
            ''' </summary>
            Public Shared Function Payments_and_Returns() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Payments/Returns"
                    Case Langauges.Arabic : Return "سداد/مرتجعات"
                    Case Langauges.French : Return "Paiements / Retours"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English text is hyphenated ("Un-paid"), while the method name has no hyphen.
            ''' </summary>
            Public Shared Function UnPaid() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Un-paid"
                    Case Langauges.Arabic : Return "غير مسدد"
                    Case Langauges.French : Return "Non payé"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        Public Class Messages
            ''' <summary>
            ''' The _space suffix marks text that ends in a space in English and Arabic. "Unable to
            ''' find " &amp; "Voucher 15" therefore gives "Unable to find Voucher 15" with no extra
            ''' separator from the caller.
            ''' </summary>
            Public Shared Function UnableToFind_space() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Unable to find "
                    Case Langauges.Arabic : Return "لم يتم العثور على "
                    Case Langauges.French : Return "Impossible à trouver"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' A complete message for when the voucher being edited cannot be located, and it asks
            ''' the user to check that another user has not deleted it. It ends in a period and is
            ''' meant to be shown without additions.
            ''' </summary>
            Public Shared Function UnableToFindVoucher_for_Edit_Please_MakeSure_VoucherStillExists() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Unable to locate voucher for edit operation, Please make sure voucher still exists and was not deleted by other user."
                    Case Langauges.Arabic : Return "لم يتم العثور على المستند المطلوب تعديله ، برجاء التأكد انه لم يتم حذفه من قبل مستخدم أخر"
                    Case Langauges.French : Return "Impossible de localiser le bon pour l'opération d'édition, Assurez que le bon existe toujours et qu'il n'a pas été supprimé par autre utilisateur."
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Column header texts. Several are abbreviations, and the dots, slashes and % signs (as in
        ''' "U/Price", "Dis. %" and "Nº") are part of the returned strings.
        ''' </summary>
        Public Class GridColumns
            ''' <summary>
            ''' Returns "Item Code" in English. In French the word order follows the English
            ''' ("Produit code").
            ''' </summary>
            Public Shared Function ItemCode() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Item Code"
                    Case Langauges.Arabic : Return "كود الصنف"
                    Case Langauges.French : Return "Produit code"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Sits next to ItemCode and uses the same pattern, so a grid can take both headers
            ''' from this class.
            ''' </summary>
            Public Shared Function ItemName() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Item Name"
                    Case Langauges.Arabic : Return "إسم الصنف"
                    Case Langauges.French : Return "Produit Nom"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' "U/Price" is a shortened form. The slash is display text, not a division.
            ''' </summary>
            Public Shared Function UnitPrice() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "U/Price"
                    Case Langauges.Arabic : Return "سعر وحدة"
                    Case Langauges.French : Return "U/Prix"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The " - " in "U/Price - Dis." is literal text, not a subtraction, and no value is
            ''' computed here.
            ''' </summary>
            Public Shared Function UnitPrice_AfterDiscount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "U/Price - Dis."
                    Case Langauges.Arabic : Return "سعر بعد الخصم"
                    Case Langauges.French : Return "U/Prix-remise"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' UnitName returns "Unit Name" and Unit returns just "Unit". Pick Unit when the
            ''' shorter header is wanted.
            ''' </summary>
            Public Shared Function UnitName() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Unit Name"
                    Case Langauges.Arabic : Return "الوحدة"
                    Case Langauges.French : Return "Unité nom"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The one-word variant of UnitName, with matching one-word Arabic and French texts.
            ''' </summary>
            Public Shared Function Unit() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Unit"
                    Case Langauges.Arabic : Return "وحدة"
                    Case Langauges.French : Return "Unité"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Header text only; the stock figure in the column comes from the caller.
            ''' </summary>
            Public Shared Function CurrentStock() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Current Stock"
                    Case Langauges.Arabic : Return "رصيد حالى"
                    Case Langauges.French : Return "Stock actuel"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English text is hyphenated ("Re-order Limit"), while the method name is not.
            ''' </summary>
            Public Shared Function ReOrderLimit() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Re-order Limit"
                    Case Langauges.Arabic : Return "حد الطلب"
                    Case Langauges.French : Return "Limite de réordre"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The English text is just "Employee", while the French adds "Nom". The headers
            ''' therefore differ in length across languages.
            ''' </summary>
            Public Shared Function WorkerName() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Employee"
                    Case Langauges.Arabic : Return "إسم الموظف"
                    Case Langauges.French : Return "Employé Nom"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' A single label that covers both cost and purchase price, separated by a literal
            ''' slash.
            ''' </summary>
            Public Shared Function CostPrice() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Cost/Buy Price"
                    Case Langauges.Arabic : Return "سعر شراء/تكلفة"
                    Case Langauges.French : Return "Coût / Achat Prix"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns a short row-number header: "Nº" in English and French and an Arabic
            ''' abbreviation ending in a period. The º character relies on the same source encoding
            ''' as the Arabic texts.
            ''' </summary>
            Public Shared Function RowNumber_ShortPrefix_SN() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Nº"
                    Case Langauges.Arabic : Return "م."
                    Case Langauges.French : Return "Nº"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Labels the added work value of a line. TotalAddedWorkValue is the same wording
            ''' prefixed with "Total".
            ''' </summary>
            Public Shared Function AddedWorkValue() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Added Value"
                    Case Langauges.Arabic : Return "قيمة تشغيل"
                    Case Langauges.French : Return "Valeur ajoutée"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The total counterpart of AddedWorkValue. The two are kept as separate functions, so
            ''' a rewording has to be made in both.
            ''' </summary>
            Public Shared Function TotalAddedWorkValue() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Total Added Value"
                    Case Langauges.Arabic : Return "إجمالى قيمة تشغيل"
                    Case Langauges.French : Return "Valeur ajoutée totale"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns "Dis. %". In the Arabic string the % sign comes first, and the right-to-left
            ''' text direction decides how it appears on screen.
            ''' </summary>
            Public Shared Function DiscountPrecentage() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Dis. %"
                    Case Langauges.Arabic : Return "% خصم"
                    Case Langauges.French : Return "Réd. %"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The value counterpart of DiscountPrecentage. Both use the same "Dis." abbreviation
            ''' in English.
            ''' </summary>
            Public Shared Function DiscountValue() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Dis. Value"
                    Case Langauges.Arabic : Return "قيمة خصم"
                    Case Langauges.French : Return "Valeur réd."
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The _ButtonLabel suffix marks text used as an action caption, so it is phrased as a
            ''' command ("Edit Store").
            ''' </summary>
            Public Shared Function EditStore_ButtonLabel() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Edit Store"
                    Case Langauges.Arabic : Return "تعديل المخزن"
                    Case Langauges.French : Return "Modifier Magasin"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Also a caption. Here the English is a noun phrase ("Item to Produce"), not a verb.
            ''' </summary>
            Public Shared Function RelatedItemToProduce_ButtonLabel() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Item to Produce"
                    Case Langauges.Arabic : Return "المنتج المطلوب إنتاجه"
                    Case Langauges.French : Return "Produit à produire"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' PackSize and PackPrice form a pair. Their French texts both end in "de l'emballage".
            ''' </summary>
            Public Shared Function PackSize() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Pack Size"
                    Case Langauges.Arabic : Return "حجم العبوة"
                    Case Langauges.French : Return "Taille de l'emballage"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Header text only; no price is calculated here.
            ''' </summary>
            Public Shared Function PackPrice() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Pack Price"
                    Case Langauges.Arabic : Return "سعر العبوة"
                    Case Langauges.French : Return "Prix de l'emballage"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The singular "Total", used in both English and French.
            ''' Fields.Table_Summary_Footer_Totals gives the plural form with the same Arabic text.
            ''' </summary>
            Public Shared Function Total_Only() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Total"
                    Case Langauges.Arabic : Return "إجمالى"
                    Case Langauges.French : Return "Total"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' The method name spells "Precentage" as is. The Arabic text is an abbreviation with
            ''' embedded periods and a leading %.
            ''' </summary>
            Public Shared Function SalesTaxes_Precentage() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Sales Tax %"
                    Case Langauges.Arabic : Return "% ض.م."
                    Case Langauges.French : Return "Vente taxe %"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Reads "Sales Tax" with no "Total". SalesTaxes_Precentage holds the matching
            ''' percentage header.
            ''' </summary>
            Public Shared Function SalesTaxes_Amount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Sales Tax"
                    Case Langauges.Arabic : Return "قيمة ض.م."
                    Case Langauges.French : Return "Vente taxe"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' "Total Amount" is a longer form than Total_Only. Choose by how much space the header
            ''' has.
            ''' </summary>
            Public Shared Function Total_Amount() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "Total Amount"
                    Case Langauges.Arabic : Return "إجمالى قيمة"
                    Case Langauges.French : Return "Montant total"
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Both functions here return prefixes that are joined directly to a value. The other
        ''' InventoryVouchers labels carry no separator.
        ''' </summary>
        Public Class KeyWords
            ''' <summary>
            ''' As the _2Points_Space suffix says, the results end with a colon
            ''' and a space, so a value can be appended straight after the prefix. For example,
            ''' "From: " &amp; "Main Store" gives "From: Main Store". Removing the space joins the
            ''' label and the value.
            ''' </summary>
            Public Shared Function From_Keyword_2Points_Space() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "From: "
                    Case Langauges.Arabic : Return "من: "
                    ' The French text has a space before the colon ("Depuis : "), while the
                    ' English and Arabic do not, so the gap between label and value differs by
                    ' language.
                    Case Langauges.French : Return "Depuis : "
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Same rule as From_Keyword_2Points_Space. The texts end in ": ",
            ''' so "To: " &amp; "Branch 2" reads "To: Branch 2" with no extra separator from the
            ''' caller.
            ''' </summary>
            Public Shared Function To_Keyword_2Points_Space() As String
                Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                    Case Langauges.English : Return "To: "
                    Case Langauges.Arabic : Return "إلى: "
                    ' The French "À: " has no space before its colon, unlike "Depuis : " above, so
                    ' the two French prefixes are spaced differently.
                    Case Langauges.French : Return "À: "
                    Case Else
                        Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Holds general inventory terms outside the voucher classes. Its single function is reached as
    ''' MC_Translation.InventoryTerms.AvailableQTY().
    ''' </summary>
    Public Class InventoryTerms
        ''' <summary>
        ''' The English text ends in "Qty." with a period. None of the texts ends in a colon or a
        ''' trailing space.
        ''' </summary>
        Public Shared Function AvailableQTY() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Available Qty."
                Case Langauges.Arabic : Return "الكمية المتاحة"
                Case Langauges.French : Return "Quantité disponible"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Labels for client record fields. Most English texts add "Client" to the method name, so
    ''' Country returns "Client Country" and City returns "Client City".
    ''' </summary>
    Public Class Clients_Fields
        ''' <summary>
        ''' The French follows the English word order ("Client Nom"), the same as the other French
        ''' client labels here.
        ''' </summary>
        Public Shared Function ClientName() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Name"
                Case Langauges.Arabic : Return "إسم العميل"
                Case Langauges.French : Return "Client Nom"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Unlike its neighbours, this text has no "Client" prefix.
        ''' </summary>
        Public Shared Function CompanyName() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Company Name"
                Case Langauges.Arabic : Return "إسم الشركة"
                Case Langauges.French : Return "Entreprise Nom"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and French texts carry the "Client" prefix, so the label is longer than the
        ''' method name suggests.
        ''' </summary>
        Public Shared Function Country() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Country"
                Case Langauges.Arabic : Return "بلد العميل"
                Case Langauges.French : Return "Client Pays"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic text joins two place terms with a literal slash. The English uses only
        ''' "City".
        ''' </summary>
        Public Shared Function City() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client City"
                Case Langauges.Arabic : Return "محافظة/مدينة العميل"
                Case Langauges.French : Return "Client Ville"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Follows the same "Client" prefix pattern as Country and City.
        ''' </summary>
        Public Shared Function Area() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Area"
                Case Langauges.Arabic : Return "منطقة العميل"
                Case Langauges.French : Return "Client zone"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The name CtypeName is used as it stands. The function returns the "Client Category"
        ''' text, and ClientMainCtype is its main-category counterpart.
        ''' </summary>
        Public Shared Function CtypeName() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Category"
                Case Langauges.Arabic : Return "تقسيم/تصنيف العميل"
                Case Langauges.French : Return "Catégorie de client"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic text is an abbreviation ending in a period, while the English and French are
        ''' written out in full.
        ''' </summary>
        Public Shared Function CashAccount() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Cash Account"
                Case Langauges.Arabic : Return "ح. نقدى"
                Case Langauges.French : Return "Compte de caisse"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Forms a pair with CashAccount, and the Arabic text uses the same abbreviated form.
        ''' </summary>
        Public Shared Function CreditAccount() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Credit Account"
                Case Langauges.Arabic : Return "ح. أجل"
                Case Langauges.French : Return "Compte créditeur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns "Manual Code" in English. The Arabic text is longer and mentions searching.
        ''' </summary>
        Public Shared Function ManualCode() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Manual Code"
                Case Langauges.Arabic : Return "كود البحث اليدوى"
                Case Langauges.French : Return "Code manuel"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English reads "Client Branch". The Arabic text is phrased as a belonging relation
        ''' rather than a noun label.
        ''' </summary>
        Public Shared Function Branch() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Branch"
                Case Langauges.Arabic : Return "يتبع فرع"
                Case Langauges.French : Return "Branche de client"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The main-category label that pairs with CtypeName. Its texts add "Main" or its
        ''' translation.
        ''' </summary>
        Public Shared Function ClientMainCtype() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Client Main Category"
                Case Langauges.Arabic : Return "تقسيم العميل الرئيسى"
                Case Langauges.French : Return "Catégorie principale de client"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    Partial Public Class Items_Fields
        ''' <summary>
        ''' The English text is the run-together "ApplyDiscount" with no space, while the Arabic and
        ''' French are ordinary phrases.
        ''' </summary>
        Public Shared Function ApplyDiscount() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "ApplyDiscount"
                Case Langauges.Arabic : Return "يتم خصم"
                Case Langauges.French : Return "Sera déduit"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The texts end with ": " so a quantity can be appended. For example,
        ''' "Special Price On Purchasing Qty: " &amp; 12 gives "Special Price On Purchasing Qty:
        ''' 12". Keep the trailing space when rewording.
        ''' </summary>
        Public Shared Function SpecialPriceOnPurchasingQty_2P_Space() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Special Price On Purchasing Qty: "
                Case Langauges.Arabic : Return "سعر خاص عند شراء عدد : "
                Case Langauges.French : Return "Prix spécial lors de l'achat d'une quantité de : "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Unlike the two _2P_Space functions, this text has no colon or trailing space. A caller
        ''' appending a quantity adds its own separator.
        ''' </summary>
        Public Shared Function SpecialPriceForQty() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Special Price for Qty"
                Case Langauges.Arabic : Return "سعر خاص للكمية"
                Case Langauges.French : Return "Prix spécial pour Quantité"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic and French texts are identical to SpecialPriceOnPurchasingQty_2P_Space. Only
        ''' the English differs, in the case of "on" and "qty", so pick the function by the English
        ''' casing you want.
        ''' </summary>
        Public Shared Function SpecialPriceOnPurchasing_Qty_2P_Space() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Special Price on Purchasing qty: "
                Case Langauges.Arabic : Return "سعر خاص عند شراء عدد : "
                Case Langauges.French : Return "Prix spécial lors de l'achat d'une quantité de : "
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Labels an offer limited in time. OfferStart names the start of that period.
        ''' </summary>
        Public Shared Function LimitedTimeOffer() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Limited Time Offer"
                Case Langauges.Arabic : Return "عرض لفترة محدودة"
                Case Langauges.French : Return "Offre à durée limitée"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English uses the verb form "Offer Starts", while the method name is the noun
        ''' "OfferStart".
        ''' </summary>
        Public Shared Function OfferStart() As String
            Select Case SoftexEngine.Softex_Library_Variables_and_Routines.Lang
                Case Langauges.English : Return "Offer Starts"
                Case Langauges.Arabic : Return "بداية العرض"
                Case Langauges.French : Return "Début du Offre"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class
End Class
