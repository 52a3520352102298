' Supplies the display captions for item fields, special offers, permission actions, selection
' commands, cash and bank vouchers and accounting terms, as parameterless shared functions grouped
' in classes nested inside MC_Translation. Each function reads Lang when it is called and uses
' Select Case to pick an English, Arabic or French literal. Any other language value falls through
' to Keyword_Not_Specified(). These classes hold no state and cache nothing, so a caption fetched
' before Lang changes stays in the old language until the caller fetches it again.
Imports SoftexEngine.Softex_Library_Variables_and_Routines

Partial Public Class MC_Translation

    Partial Public Class Items_Fields
        ''' <summary>
        ''' Items_Fields groups the captions for item master-data fields and offers.
        ''' FromSellingPrice shows the pattern every function here follows: it evaluates Lang on
        ''' each call and returns one fixed literal, so English gives "From Selling Price".
        ''' </summary>
        Public Shared Function FromSellingPrice() As String
            ' Select Case tests Lang against each Case in order and stops at the first match. A
            ' new language therefore needs its own Case line here and in every sibling function;
            ' until then that language shows the fallback.
            Select Case Lang
                Case ELang.English : Return "From Selling Price"
                Case ELang.Arabic : Return "من سعر البيع"
                Case ELang.French : Return "De Prix de vente"
                ' Case Else catches every Lang value not listed above, so an unlisted ELang member
                ' gets Keyword_Not_Specified() rather than an exception or Nothing.
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Only the label text is returned; no offer date or value is joined to it, so callers
        ''' append those themselves.
        ''' </summary>
        Public Shared Function OfferEnd() As String
            Select Case Lang
                Case ELang.English : Return "Offer Ends"
                Case ELang.Arabic : Return "نهاية العرض"
                Case ELang.French : Return "Fin de l'offre"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Pairs with Suspended_SpecialOffer below as two status captions. Both are chosen by the
        ''' same Lang, so a status column filled from them stays in one language.
        ''' </summary>
        Public Shared Function Running_SpecialOffer() As String
            Select Case Lang
                Case ELang.English : Return "Running Special Offer"
                Case ELang.Arabic : Return "عرض مستمر"
                Case ELang.French : Return "Offre continue"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Suspended_SpecialOffer() As String
            Select Case Lang
                Case ELang.English : Return "Suspended Special Offer"
                Case ELang.Arabic : Return "عرض موقوف"
                Case ELang.French : Return "Offre suspendu"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' This caption is phrased as an action in all three languages, unlike the noun labels
        ''' around it, so it fits a command or menu entry rather than a field heading.
        ''' </summary>
        Public Shared Function ShowItemDetailedFile() As String
            Select Case Lang
                Case ELang.English : Return "Show Detailed Item Records"
                Case ELang.Arabic : Return "عرض ملف الصنف التفصيلى"
                Case ELang.French : Return "Voir la fiche détaillée du produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns the plural form only. Each grammatical form of a caption is a separate literal
        ''' and a separate function, so no singular is derived from this text.
        ''' </summary>
        Public Shared Function ServiceItems_Plural() As String
            Select Case Lang
                Case ELang.English : Return "Service Items"
                Case ELang.Arabic : Return "أصناف خدمية"
                Case ELang.French : Return "produits de service"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Counterpart of ServiceItems_Plural for commodity items. The two are independent
        ''' literals, so editing one leaves the other unchanged.
        ''' </summary>
        Public Shared Function CommodityItems_plural() As String
            Select Case Lang
                Case ELang.English : Return "Commodity Items"
                Case ELang.Arabic : Return "أصناف سلعية"
                Case ELang.French : Return "produits de base"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Made to be concatenated in front of another word: the trailing space is part of each
        ''' listed literal.
        ''' </summary>
        Public Shared Function Difference_Space() As String
            Select Case Lang
                ' Worked example: Difference_Space() & "Qty" gives "Variance Qty" in English and
                ' "Différence Qty" in French, with no separator added by the caller.
                Case ELang.English : Return "Variance "
                Case ELang.Arabic : Return "فرق "
                Case ELang.French : Return "Différence "
                ' The fallback has no trailing space, so with an unlisted language the
                ' concatenated text runs straight into whatever follows.
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Same word as Difference_Space, but followed by a line break, so the caller's value lands
        ''' on the next line of a multi-line header.
        ''' </summary>
        Public Shared Function Difference_NewLine() As String
            Select Case Lang
                ' Environment.NewLine is appended at run time and is the platform's line break. On
                ' Windows it is CR LF, so the English result is 10 characters: 8 letters plus 2.
                Case ELang.English : Return "Variance" & Environment.NewLine
                Case ELang.Arabic : Return "فرق" & Environment.NewLine
                Case ELang.French : Return "Différence" & Environment.NewLine
                ' The fallback gets no line break, so Difference_NewLine() & value stays on one
                ' line when Lang is not one of the three listed languages.
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ItemStatus() As String
            Select Case Lang
                Case ELang.English : Return "Item Status"
                Case ELang.Arabic : Return "حالة الصنف"
                Case ELang.French : Return "État du produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Apart from its name, it returns a plain label just like its neighbours; the _Field
        ''' suffix changes nothing in the result.
        ''' </summary>
        Public Shared Function ItemType_Field() As String
            Select Case Lang
                Case ELang.English : Return "Item Type"
                Case ELang.Arabic : Return "نوع الصنف"
                Case ELang.French : Return "Type du produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function MainUnit() As String
            Select Case Lang
                Case ELang.English : Return "Main Unit"
                Case ELang.Arabic : Return "الوحدة الرئيسية"
                Case ELang.French : Return "Unité principale"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' MainUnitSize is its own literal, not MainUnit with a suffix added, so a wording change
        ''' to MainUnit must be repeated here by hand.
        ''' </summary>
        Public Shared Function MainUnitSize() As String
            Select Case Lang
                Case ELang.English : Return "Main Unit Size"
                Case ELang.Arabic : Return "حجم الوحدة الرئيسية"
                Case ELang.French : Return "Taille de l'unité principale"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ItemName() As String
            Select Case Lang
                Case ELang.English : Return "Item Name"
                Case ELang.Arabic : Return "إسم الصنف"
                Case ELang.French : Return "Nom du produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English text is "Alternative Name", while the Arabic and French texts label an
        ''' English-language name. The meaning shown therefore differs by language, and each Case
        ''' must be edited separately.
        ''' </summary>
        Public Shared Function ItemEName() As String
            Select Case Lang
                Case ELang.English : Return "Alternative Name"
                Case ELang.Arabic : Return "الإسم الإنجليزى"
                Case ELang.French : Return "Nom en anglais"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The slash joins both terms inside a single literal in every language, so callers get one
        ''' combined label, not two captions to place themselves.
        ''' </summary>
        Public Shared Function Code_BarCode() As String
            Select Case Lang
                Case ELang.English : Return "Code/Barcode"
                Case ELang.Arabic : Return "كود/باركود"
                Case ELang.French : Return "Code / Code à barres'"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function MainSupplier() As String
            Select Case Lang
                Case ELang.English : Return "Main Supplier"
                Case ELang.Arabic : Return "المورد الرئيسى"
                Case ELang.French : Return "Fournisseur principal"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The digit 3 is written into each literal, so this function only ever labels the third
        ''' group; it does not format a group number.
        ''' </summary>
        Public Shared Function Group3() As String
            Select Case Lang
                Case ELang.English : Return "Group 3"
                Case ELang.Arabic : Return "تقسيم 3"
                Case ELang.French : Return "Groupe 3"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Each Case is a fixed string, so the Arabic and French texts are not built from the
        ''' English one and must be maintained side by side.
        ''' </summary>
        Public Shared Function TreeGroup() As String
            Select Case Lang
                Case ELang.English : Return "Tree Classification"
                Case ELang.Arabic : Return "تقسيم شجرى"
                Case ELang.French : Return "Classification des arbres"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Combined label. ItemDescription further down returns only the description part, so pick
        ''' one or the other depending on whether remarks share the same field.
        ''' </summary>
        Public Shared Function ItemDescription_Remarks() As String
            Select Case Lang
                Case ELang.English : Return "Item Description/Remarks"
                Case ELang.Arabic : Return "وصف الصنف/ملاحظات"
                Case ELang.French : Return "Produit Description/Remqrques"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and French texts end in "?" but the Arabic one has no question mark, so a
        ''' caller that appends its own "?" would double it in two of the three languages.
        ''' </summary>
        Public Shared Function ItemHasBatchNo() As String
            Select Case Lang
                Case ELang.English : Return "Item Has Batch Numbers?"
                Case ELang.Arabic : Return "الصنف له أرقام تشغيل"
                Case ELang.French : Return "sont là numéros de lot pour le produit?"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Another single-literal combined label; the slash is part of the text, as in
        ''' Code_BarCode.
        ''' </summary>
        Public Shared Function BuyCostPrice() As String
            Select Case Lang
                Case ELang.English : Return "Buy/Cost Price"
                Case ELang.Arabic : Return "سعر الشراء/التكلفة"
                Case ELang.French : Return "Achat/Coût Prix"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Only the English caption is abbreviated ("Min."); the Arabic and French texts are
        ''' written out, so the width of this caption varies noticeably by language.
        ''' </summary>
        Public Shared Function MinSellPrice() As String
            Select Case Lang
                Case ELang.English : Return "Min. Sell Price"
                Case ELang.Arabic : Return "أقل سعر بيع"
                Case ELang.French : Return "prix minimum de vente"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Unit() As String
            Select Case Lang
                Case ELang.English : Return "Unit"
                Case ELang.Arabic : Return "وحدة القياس"
                Case ELang.French : Return "Unité"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English caption reads "Pack Size" while the Arabic one names the larger storage
        ''' unit. The caption shown depends on Lang in meaning as well as in wording.
        ''' </summary>
        Public Shared Function LargeUnit() As String
            Select Case Lang
                Case ELang.English : Return "Pack Size"
                Case ELang.Arabic : Return "وحدة التخزين الكبرى"
                Case ELang.French : Return "Taille de l'emballage"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Description-only label, used where remarks are not part of the field; see
        ''' ItemDescription_Remarks above.
        ''' </summary>
        Public Shared Function ItemDescription() As String
            Select Case Lang
                Case ELang.English : Return "Item Description"
                Case ELang.Arabic : Return "وصف الصنف"
                Case ELang.French : Return "Description du Produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ItemPhotos() As String
            Select Case Lang
                Case ELang.English : Return "Item Photos"
                Case ELang.Arabic : Return "صور الصنف"
                Case ELang.French : Return "Photos du Produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' A short caption for narrow columns: the Arabic result is one letter, while English and
        ''' French return the full word, so space should be sized for the longest text.
        ''' </summary>
        Public Shared Function Piece_Short() As String
            Select Case Lang
                Case ELang.English : Return "Piece"
                Case ELang.Arabic : Return "ق"
                Case ELang.French : Return "Pièce"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The percent sign is inside each literal, so callers must not add another one. The Arabic
        ''' text is an abbreviation with a space before "%", while English and French have none.
        ''' </summary>
        Public Shared Function SalesTaxes_Precentage_Short() As String
            Select Case Lang
                Case ELang.English : Return "Sales Tax%"
                Case ELang.Arabic : Return "ض.م %"
                Case ELang.French : Return "Taxe de vente%"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Pack() As String
            Select Case Lang
                Case ELang.English : Return "Pack"
                Case ELang.Arabic : Return "عبوة"
                Case ELang.French : Return "Meute"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English result is just "Ex-Work", while the Arabic and French texts add a
        ''' purchase-price phrase and keep the Latin "Ex-Work" inside. The Arabic caption therefore
        ''' mixes scripts in one string.
        ''' </summary>
        Public Shared Function ExWork() As String
            Select Case Lang
                Case ELang.English : Return "Ex-Work"
                Case ELang.Arabic : Return "سعر شراء Ex-Work"
                Case ELang.French : Return "Prix d'achat Ex-Work"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English wording is "Buy Currency"; the function returns only the label, never a
        ''' currency code or value.
        ''' </summary>
        Public Shared Function CostCoin() As String
            Select Case Lang
                Case ELang.English : Return "Buy Currency"
                Case ELang.Arabic : Return "عملة الشراء"
                Case ELang.French : Return "Monnaie d'achat"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English and French both return "Profit", while the Arabic text names the item's
        ''' profitability.
        ''' </summary>
        Public Shared Function ItemProfitability() As String
            Select Case Lang
                Case ELang.English : Return "Profit"
                Case ELang.Arabic : Return "ربحية الصنف"
                Case ELang.French : Return "Profit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' ProfitOverCost and ProfitPrecentage below are two distinct labels. The first names
        ''' profit relative to cost; the second's Arabic text names a profit margin. Nothing is
        ''' computed here, so which ratio a column actually holds is decided by its caller.
        ''' </summary>
        Public Shared Function ProfitOverCost() As String
            Select Case Lang
                Case ELang.English : Return "Profit/Cost %"
                Case ELang.Arabic : Return "% الربح/التكلفة"
                Case ELang.French : Return "Profit / Coût %"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ProfitPrecentage() As String
            Select Case Lang
                Case ELang.English : Return "Profit%"
                Case ELang.Arabic : Return "% هامش الربح"
                Case ELang.French : Return "Profit%"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' MinStock, MaxStock and ReOrderAmount are three related threshold labels. Each is a
        ''' separate literal with its own abbreviation style, so keep their wording in step by hand.
        ''' </summary>
        Public Shared Function MinStock() As String
            Select Case Lang
                Case ELang.English : Return "Min. Stock"
                Case ELang.Arabic : Return "الحد الأدنى"
                Case ELang.French : Return "Minimale en stock"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function MaxStock() As String
            Select Case Lang
                Case ELang.English : Return "Max Stock"
                Case ELang.Arabic : Return "الحد الأقصى"
                Case ELang.French : Return "Maximale en stock"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English says "Limit" even though the name says Amount; the returned text is what
        ''' callers display.
        ''' </summary>
        Public Shared Function ReOrderAmount() As String
            Select Case Lang
                Case ELang.English : Return "Re-order Limit"
                Case ELang.Arabic : Return "حد الطلب"
                Case ELang.French : Return "limite d'ordre"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Weight() As String
            Select Case Lang
                Case ELang.English : Return "Weight"
                Case ELang.Arabic : Return "الوزن"
                Case ELang.French : Return "Poids"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The slash-joined literal gives one caption for both measures; the French text uses the
        ''' words for capacity and space.
        ''' </summary>
        Public Shared Function Volume_Area() As String
            Select Case Lang
                Case ELang.English : Return "Volume/Area"
                Case ELang.Arabic : Return "السعة/المساحة"
                Case ELang.French : Return "Capacité / espace"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic text ends with the Arabic question mark, a different character from "?". A
        ''' string test for a trailing "?" will find it only in English and French, and the same
        ''' holds for IsEndProduct.
        ''' </summary>
        Public Shared Function IsRawMaterial() As String
            Select Case Lang
                Case ELang.English : Return "Raw Material?"
                Case ELang.Arabic : Return "خام؟"
                Case ELang.French : Return "Matière première?"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function IsEndProduct() As String
            Select Case Lang
                Case ELang.English : Return "End Product?"
                Case ELang.Arabic : Return "منتج تام؟"
                Case ELang.French : Return "Produit fini?"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The Arabic text names production and operation, which is broader than the English
        ''' "Manufacturing"; the texts are independent literals.
        ''' </summary>
        Public Shared Function ManufacturingCategory() As String
            Select Case Lang
                Case ELang.English : Return "Manufacturing Category"
                Case ELang.Arabic : Return "تقسيم الإنتاج و التشغيل"
                Case ELang.French : Return "Catégorie de fabrication"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' SellPriceOverInternet and ItemsInfoOnInternet share the "/Internet" form in every
        ''' language, so they read as a matching pair of online-related labels.
        ''' </summary>
        Public Shared Function SellPriceOverInternet() As String
            Select Case Lang
                Case ELang.English : Return "Sell Price/Internet"
                Case ELang.Arabic : Return "سعر البيع/الإنترنت"
                Case ELang.French : Return "Prix de vente / Internet"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function ItemsInfoOnInternet() As String
            Select Case Lang
                Case ELang.English : Return "Item Informaiton/Internet"
                Case ELang.Arabic : Return "بيانات الصنف/الإنترنت"
                Case ELang.French : Return "Produit Information / Internet"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' A longer, more explicit caption than LargeUnit; both may label pack size, but they are
        ''' separate literals and must be edited separately.
        ''' </summary>
        Public Shared Function ItemMainPackSize() As String
            Select Case Lang
                Case ELang.English : Return "Item Main Pack size"
                Case ELang.Arabic : Return "حجم العبوة الرئيسية للصنف"
                Case ELang.French : Return "Taille de l'emballage principal du produit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' A plural heading; the per-offer status captions are Running_SpecialOffer and
        ''' Suspended_SpecialOffer above.
        ''' </summary>
        Public Shared Function SpecialOffers() As String
            Select Case Lang
                Case ELang.English : Return "Special Offers"
                Case ELang.Arabic : Return "عروض البيع الخاصة"
                Case ELang.French : Return "Offres spéciales"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Groups the captions for the security screens in two nested classes and declares no members
    ''' of its own, so callers reach them as, for example,
    ''' MC_Translation.SecurityModule.Permissions.Add().
    ''' </summary>
    Public Class SecurityModule
        ''' <summary>
        ''' Labels for six permission actions. They are display text only, and nothing here ties a
        ''' label to an actual right, so rewording them does not change what a permission allows.
        ''' </summary>
        Public Class Permissions
            Public Shared Function Add() As String
                Select Case Lang
                    Case ELang.English : Return "Add"
                    ' The Arabic caption for Add is the word for "new", which matches how the
                    ' action reads in that UI rather than a literal translation.
                    Case ELang.Arabic : Return "جديد"
                    Case ELang.French : Return "Ajouter"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function Edit() As String
                Select Case Lang
                    Case ELang.English : Return "Edit"
                    Case ELang.Arabic : Return "تعديل"
                    Case ELang.French : Return "Éditer"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function View() As String
                Select Case Lang
                    Case ELang.English : Return "View"
                    Case ELang.Arabic : Return "مشاهدة"
                    Case ELang.French : Return "Montrer"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function Reports() As String
                Select Case Lang
                    Case ELang.English : Return "Reports"
                    Case ELang.Arabic : Return "تقارير"
                    Case ELang.French : Return "Rapports"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            Public Shared Function Delete() As String
                Select Case Lang
                    Case ELang.English : Return "Delete"
                    Case ELang.Arabic : Return "حذف"
                    Case ELang.French : Return "Effacer"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Unlike the single-word actions above, this caption is two words in each language, so
            ''' it needs more room in a permissions grid.
            ''' </summary>
            Public Shared Function Manage_Files() As String
                Select Case Lang
                    Case ELang.English : Return "Manage Files"
                    Case ELang.Arabic : Return "إدارة ملفات"
                    Case ELang.French : Return "Gestion des fichiers"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
        ''' <summary>
        ''' Captions for bulk selection commands. These functions only return text; they check or
        ''' uncheck nothing themselves.
        ''' </summary>
        Public Class CheckBoxFunctions
            Public Shared Function CheckAll() As String
                Select Case Lang
                    Case ELang.English : Return "Check All"
                    Case ELang.Arabic : Return "إختيار الكل"
                    Case ELang.French : Return "Sélectionner tout"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Pairs with CheckAll; both switch language together because both read the same Lang.
            ''' </summary>
            Public Shared Function UnCheckAll() As String
                Select Case Lang
                    Case ELang.English : Return "UnCheck All"
                    Case ELang.Arabic : Return "إلغاء إختيار الكل"
                    Case ELang.French : Return "Désélectionner tout"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
    End Class

    ''' <summary>
    ''' The voucher document names are declared directly on CashVouchers, and the labels for the
    ''' fields on those vouchers are in the nested Fields class.
    ''' </summary>
    Public Class CashVouchers
        Public Shared Function CashInVoucher_Name() As String
            Select Case Lang
                Case ELang.English : Return "Cash In Voucher"
                Case ELang.Arabic : Return "إذن إستلام نقدية"
                Case ELang.French : Return "Pièce justificative de quittance d'argent"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Mirrors CashInVoucher_Name for money paid out. The two are separate literals, so
        ''' changing one leaves the other as it is.
        ''' </summary>
        Public Shared Function CashOutVoucher_Name() As String
            Select Case Lang
                Case ELang.English : Return "Cash Out Voucher"
                Case ELang.Arabic : Return "إذن صرف نقدية"
                Case ELang.French : Return "Pièce justificative de l'échange d'argent"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Field captions shared by the cash voucher screens, reached as
        ''' MC_Translation.CashVouchers.Fields.
        ''' </summary>
        Public Class Fields
            Public Shared Function Collector_EmployeeName() As String
                Select Case Lang
                    Case ELang.English : Return "Collected By"
                    Case ELang.Arabic : Return "موظف التحصيل"
                    Case ELang.French : Return "collecté par"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Names the person paid; PaidToIDNo below labels that person's ID number, so the two
            ''' are normally shown together.
            ''' </summary>
            Public Shared Function PaidToName() As String
                Select Case Lang
                    Case ELang.English : Return "Payee Name"
                    Case ELang.Arabic : Return "إسم المسدد إليه"
                    Case ELang.French : Return "Payé à"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
            ''' <summary>
            ''' Returns only the label; any ID number is supplied and formatted by the caller.
            ''' </summary>
            Public Shared Function PaidToIDNo() As String
                Select Case Lang
                    Case ELang.English : Return "Payee ID No."
                    Case ELang.Arabic : Return "رقم بطاقة المسدد إليه"
                    Case ELang.French : Return "Numéro d'identification du payé"
                    Case Else : Return Keyword_Not_Specified()
                End Select
            End Function
        End Class
    End Class
    ''' <summary>
    ''' Holds a single caption for bank account screens.
    ''' </summary>
    Public Class BankAccounts
        Public Shared Function SwiftDetails() As String
            Select Case Lang
                Case ELang.English : Return "Swift Details"
                ' The Arabic text adds the term SWIFT in parentheses after its description, so it
                ' is longer than the English and French captions.
                Case ELang.Arabic : Return "بيانات التحويل (السويفت)"
                Case ELang.French : Return "Détails de SWIFT"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

    ''' <summary>
    ''' Follows the same naming scheme as CashVouchers for bank documents, but has no nested Fields
    ''' class.
    ''' </summary>
    Public Class BankVouchers
        Public Shared Function BankInVoucher_Name() As String
            Select Case Lang
                Case ELang.English : Return "Bank-In Voucher"
                Case ELang.Arabic : Return "إشعار إضافة بنكى"
                Case ELang.French : Return "Avis ajouté de la banque"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Counterpart of BankInVoucher_Name for outgoing bank movements.
        ''' </summary>
        Public Shared Function BankOutVoucher_Name() As String
            Select Case Lang
                Case ELang.English : Return "Bank-Out Voucher"
                Case ELang.Arabic : Return "إشعار صرف بنكى"
                Case ELang.French : Return "Avis échange de la Banque"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
    End Class
    Partial Public Class AccountingTerms
        ''' <summary>
        ''' AccountingTerms holds general ledger and report captions. Debit and Credit below are
        ''' used as a matching pair of column headings and switch language together through Lang.
        ''' </summary>
        Public Shared Function Debit() As String
            Select Case Lang
                Case ELang.English : Return "Debit"
                Case ELang.Arabic : Return "مدين"
                Case ELang.French : Return "Débit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Credit() As String
            Select Case Lang
                Case ELang.English : Return "Credit"
                Case ELang.Arabic : Return "دائن"
                Case ELang.French : Return "Crédit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function StartingBalance() As String
            Select Case Lang
                Case ELang.English : Return "Starting Balance"
                Case ELang.Arabic : Return "رصيد أول المدة"
                Case ELang.French : Return "Solde de départ"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' A separate literal from Credit, so editing the Credit caption does not change this
        ''' label.
        ''' </summary>
        Public Shared Function Credit_Limit() As String
            Select Case Lang
                Case ELang.English : Return "Credit Limit"
                Case ELang.Arabic : Return "حد إئتمانى"
                Case ELang.French : Return "limite de crédit"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' English and French both return "Balance"; only the Arabic text differs.
        ''' </summary>
        Public Shared Function Balance() As String
            Select Case Lang
                Case ELang.English : Return "Balance"
                Case ELang.Arabic : Return "رصيد"
                Case ELang.French : Return "Balance"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' TotalBalance is its own literal, not Total() joined to Balance(), so it reads naturally
        ''' in each language.
        ''' </summary>
        Public Shared Function TotalBalance() As String
            Select Case Lang
                Case ELang.English : Return "Total Balance"
                Case ELang.Arabic : Return "إجمالى الرصيد"
                Case ELang.French : Return "Total Solde"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        Public Shared Function Total() As String
            Select Case Lang
                Case ELang.English : Return "Total"
                Case ELang.Arabic : Return "إجمالى"
                Case ELang.French : Return "Total"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The English and Arabic captions are abbreviated ("Rec." and a one-letter prefix), while
        ''' the French text is written out, so column width must fit the French.
        ''' </summary>
        Public Shared Function Receivables_UnderCollection() As String
            Select Case Lang
                Case ELang.English : Return "Under Collection Rec."
                Case ELang.Arabic : Return "أ. تحت التحصيل"
                Case ELang.French : Return "créances En vertu de Collection"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Uses the same abbreviation style as Receivables_UnderCollection, so the two line up as a
        ''' pair of receivable states.
        ''' </summary>
        Public Shared Function Receivables_Rejected() As String
            Select Case Lang
                Case ELang.English : Return "Rejected Rec."
                Case ELang.Arabic : Return "أ. مرتدة"
                Case ELang.French : Return "Créances rejetées"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Returns real caption text, not Nothing or an empty string, so it can fill a cell that
        ''' has no value. Its length varies widely: 3 characters in English, a short phrase in
        ''' French.
        ''' </summary>
        Public Shared Function NotApplicable() As String
            Select Case Lang
                Case ELang.English : Return "N/A"
                Case ELang.Arabic : Return "لا يوجد"
                Case ELang.French : Return "Il n'y a pas"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' The last caption in AccountingTerms. It follows the same Lang-driven Select Case as
        ''' every function above, with the same fallback for unlisted languages.
        ''' </summary>
        Public Shared Function Inventory_Adjustments() As String
            Select Case Lang
                Case ELang.English : Return "Inventory Adjustments"
                Case ELang.Arabic : Return "تسويات جرد مخزنى"
                Case ELang.French : Return "Ajustements d'inventaire"
                Case Else : Return Keyword_Not_Specified()
            End Select
        End Function
    End Class

End Class
