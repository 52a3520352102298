' Stand-in for the maker's engine library (SoftexEngine): TafModule.caltaf, an amount in words
' ("tafqeet") as the printed invoices show it under their totals. The callers print it after an
' Arabic caption and pass Arabic coin names ("قرش" for the small coin), so the words are Arabic:
' "فقط ألف ومائتان وخمسون جنيه وخمسون قرش لا غير".
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Public Module TafModule

#Region "Words"
        Private ReadOnly Ones() As String = {"", "واحد", "اثنان", "ثلاثة", "أربعة", "خمسة", "ستة", "سبعة", "ثمانية", "تسعة", "عشرة"}
        Private ReadOnly Teens() As String = {"", "أحد عشر", "اثنا عشر", "ثلاثة عشر", "أربعة عشر", "خمسة عشر", "ستة عشر", "سبعة عشر", "ثمانية عشر", "تسعة عشر"}
        Private ReadOnly Tens() As String = {"", "", "عشرون", "ثلاثون", "أربعون", "خمسون", "ستون", "سبعون", "ثمانون", "تسعون"}
        Private ReadOnly Hundreds() As String = {"", "مائة", "مائتان", "ثلاثمائة", "أربعمائة", "خمسمائة", "ستمائة", "سبعمائة", "ثمانمائة", "تسعمائة"}

        ''' <summary>The scales of the groups of three digits: singular, dual, plural (3 to 10).</summary>
        Private ReadOnly Scales()() As String = {
            New String() {"", "", ""},
            New String() {"ألف", "ألفان", "آلاف"},
            New String() {"مليون", "مليونان", "ملايين"},
            New String() {"مليار", "ملياران", "مليارات"},
            New String() {"ترليون", "ترليونان", "ترليونات"}}
#End Region

#Region "Amount in words"
        ''' <summary>
        ''' The amount in words with its coins: Amount is the figure as text ("1250.50", "986.5": the
        ''' digits after the point are the small coin's hundredths, "986.5" gives 50). A zero small
        ''' coin is left out; an amount that can't be read gives "".
        ''' </summary>
        Public Function caltaf(ByVal Amount As String, ByVal CoinName As String, ByVal SubCoinName As String) As String
            Try
                Dim Value As Decimal
                If Not Decimal.TryParse(Amount, Globalization.NumberStyles.Number, Globalization.CultureInfo.CurrentCulture, Value) AndAlso
                   Not Decimal.TryParse(Amount, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, Value) Then
                    Return ""
                End If
                Value = Math.Abs(Value)
                Dim Whole As Decimal = Decimal.Truncate(Value)
                Dim Fraction As Integer = CInt(Decimal.Round((Value - Whole) * 100, MidpointRounding.AwayFromZero))
                If Fraction = 100 Then Whole += 1 : Fraction = 0

                Dim Result As String = "فقط " & NumberInWords(Whole) & " " & CoinName
                If Fraction > 0 Then Result &= " و" & NumberInWords(Fraction) & " " & SubCoinName
                Return Result & " لا غير"
            Catch ex As Exception
                LogError(ex.ToString & " :: @TafModule.caltaf")
                Return ""
            End Try
        End Function

        ''' <summary>A whole number in Arabic words: 1250 gives "ألف ومائتان وخمسون".</summary>
        Public Function NumberInWords(ByVal Number As Decimal) As String
            If Number = 0 Then Return "صفر"
            Dim Groups As New List(Of Integer)
            While Number > 0
                Groups.Add(CInt(Number Mod 1000))
                Number = Decimal.Truncate(Number / 1000)
            End While
            Dim Parts As New List(Of String)
            For i As Integer = Math.Min(Groups.Count, Scales.Length) - 1 To 0 Step -1
                If Groups(i) > 0 Then Parts.Add(GroupInWords(Groups(i), i))
            Next
            Return String.Join(" و", Parts)
        End Function

        ''' <summary>One group of three digits with its scale: 1 thousand "ألف", 2 "ألفان", 3 to 10 "آلاف".</summary>
        Private Function GroupInWords(ByVal N As Integer, ByVal Scale As Integer) As String
            If Scale = 0 Then Return UpToThousand(N)
            If N = 1 Then Return Scales(Scale)(0)
            If N = 2 Then Return Scales(Scale)(1)
            Dim LastTwo As Integer = N Mod 100
            If LastTwo >= 3 AndAlso LastTwo <= 10 Then Return UpToThousand(N) & " " & Scales(Scale)(2)
            Return UpToThousand(N) & " " & Scales(Scale)(0)
        End Function

        ''' <summary>0 to 999 in words: 345 gives "ثلاثمائة وخمسة وأربعون".</summary>
        Private Function UpToThousand(ByVal N As Integer) As String
            Dim Parts As New List(Of String)
            If N \ 100 > 0 Then Parts.Add(Hundreds(N \ 100))
            Dim R As Integer = N Mod 100
            If R > 0 Then
                If R <= 10 Then
                    Parts.Add(Ones(R))
                ElseIf R < 20 Then
                    Parts.Add(Teens(R - 10))
                ElseIf R Mod 10 = 0 Then
                    Parts.Add(Tens(R \ 10))
                Else
                    Parts.Add(Ones(R Mod 10) & " و" & Tens(R \ 10))
                End If
            End If
            Return String.Join(" و", Parts)
        End Function
#End Region

    End Module

End Namespace
