''' <summary>
''' Builds SQL expression text for a unit sales price, to be placed inside a caller's query. Each
''' function picks one base: a call to dbo.getitemmovenetprice with five 0/1 flags, the price column
''' alone, or price plus discount. It can then append a tax term taken from price and salestaxes.
''' GetSalesPriceField takes an optional table prefix and wraps the whole result in parentheses,
''' while GetSalesPriceFieldOnItemTransView always names itemtransview columns.
''' </summary>
Public Module SharedSalesCode
    Public Function GetSalesPriceField(ByVal ShowNetPrice As Boolean, ByVal ApplyDiscount1 As Boolean, ByVal ApplyDiscount2 As Boolean, ByVal ApplyDiscount3 As Boolean, ByVal ApplyInlinediscount As Boolean, ByVal ApplyOtherDiscount As Boolean, ByVal AddSalesTaxes As Boolean, Optional ByVal TblName As String = "") As String
        ' A prefix of "t" yields column references such as "t.price", and an empty prefix leaves
        ' bare column names.
        If TblName.Length > 0 Then TblName = TblName & "."
        Dim SQL_UnitPriceField As String = "("

        If ShowNetPrice = True Then
            ' The flags follow in a fixed order: discount1, discount2, discount3, inline, other.
            ' Each is 1 when applied and 0 otherwise, so all true with no prefix gives
            ' "dbo.getitemmovenetprice(serial,1,1,1,1,1)".
            SQL_UnitPriceField &= "dbo.getitemmovenetprice(" & TblName & "serial"
            If ApplyDiscount1 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyDiscount2 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyDiscount3 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyInlinediscount = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyOtherDiscount = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            SQL_UnitPriceField &= ")"
        ElseIf ApplyInlinediscount = True Then
            SQL_UnitPriceField &= TblName & "price"
        Else
            ' With price 90 and discount 10 this base evaluates to 100, while the inline branch
            ' above yields 90.
            SQL_UnitPriceField &= TblName & "price+" & TblName & "discount"
        End If

        'tax
        If AddSalesTaxes = True Then
            ' The tax uses the price column, not the net or discounted base chosen above, so price
            ' 50 with salestaxes 10 adds 5 in every branch.
            SQL_UnitPriceField &= " + (" & TblName & "price*" & TblName & "salestaxes*0.01)"
        End If

        ' This closes the parenthesis opened at the start. With prefix "m", no net price, no
        ' inline discount and tax on, the result is "(m.price+m.discount +
        ' (m.price*m.salestaxes*0.01))".
        SQL_UnitPriceField &= ")"
        Return SQL_UnitPriceField
    End Function
    ''' <summary>
    ''' This has no outer parentheses, so callers must add them. The tax here covers one unit,
    ''' as in GetSalesPriceField: price 200 with 15 tax adds 30.
    ''' </summary>
    Public Function GetSalesPriceFieldOnItemTransView(ByVal ShowNetPrice As Boolean, ByVal ApplyDiscount1 As Boolean, ByVal ApplyDiscount2 As Boolean, ByVal ApplyDiscount3 As Boolean, ByVal ApplyInlinediscount As Boolean, ByVal ApplyOtherDiscount As Boolean, ByVal AddSalesTaxes As Boolean) As String
        Dim SQL_UnitPriceField As String


        If ShowNetPrice = True Then
            SQL_UnitPriceField = "dbo.getitemmovenetprice(itemtransview.serial"
            If ApplyDiscount1 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyDiscount2 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyDiscount3 = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyInlinediscount = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            If ApplyOtherDiscount = True Then
                SQL_UnitPriceField &= ",1"
            Else
                SQL_UnitPriceField &= ",0"
            End If
            SQL_UnitPriceField &= ")"
        ElseIf ApplyInlinediscount = True Then
            SQL_UnitPriceField = "itemtransview.price"
        Else
            ' With inline discount and tax both off, the whole result is just
            ' "itemtransview.price+itemtransview.discount".
            SQL_UnitPriceField = "itemtransview.price+itemtransview.discount"
        End If
        'tax
        If AddSalesTaxes = True Then
            SQL_UnitPriceField &= " + (itemtransview.price*itemtransview.salestaxes*0.01)"
        End If


        Return SQL_UnitPriceField
    End Function
End Module
