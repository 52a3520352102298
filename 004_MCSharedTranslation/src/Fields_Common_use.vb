' Returns localized labels for generic fields such as date, description, currency and amount. Each
' function switches on the current Lang and returns a literal for Arabic, US English or Swiss
' French. For any other value it returns the result of Keyword_Not_Specified. The nested class is
' declared Partial, so more labels can be added under the same Fields_Common_use name from other
' files.
Imports SoftexEngine
Partial Public Class MC_Translation


    Partial Public Class Fields_Common_use
        ''' <summary>
        ''' A function named Date would clash with the Visual Basic Date keyword and type and would
        ''' need to be written as [Date]. The English and French values here are identical.
        ''' </summary>
        Public Shared Function DateField() As String
            Select Case Lang
                ' Unlike BaseForms, English comes first here. The order has no effect because each
                ' Case value is distinct.
                Case Languages.English_USA
                    Return "Date"
                Case Languages.Arabic
                    Return "تاريخ"
                Case Languages.French_CH
                    Return "Date"
                Case Else
                    Return Keyword_Not_Specified()

            End Select
        End Function

        Public Shared Function Description() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Description"
                Case Languages.Arabic
                    Return "بيان"

                Case Languages.French_CH
                    Return "Description"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        Public Shared Function SideName() As String
            Select Case Lang


                Case Languages.English_USA
                    Return "Side Name"
                Case Languages.Arabic
                    Return "طرف الحركة"
                Case Languages.French_CH
                    Return "Nom du Side"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' The name says Coin, but every language returns a currency label. Callers must use this
        ''' name to get that label.
        ''' </summary>
        Public Shared Function CoinName() As String
            Select Case Lang

                Case Languages.English_USA
                    Return "Currency"
                Case Languages.Arabic
                    Return "عملة"
                Case Languages.French_CH
                    Return "Monnaie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

        ''' <summary>
        ''' Returns the exchange rate label as a separate string from CoinName, so a screen that
        ''' shows both gets two independent captions.
        ''' </summary>
        Public Shared Function CoinRate() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Exchange Rate"
                Case Languages.Arabic
                    Return "سعر الصرف"
                Case Languages.French_CH
                    Return "Taux de change"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function


        ''' <summary>
        ''' The French and Arabic values both mean "value" rather than being direct translations of
        ''' "Amount". Keep this in mind when searching the UI text for a label.
        ''' </summary>
        Public Shared Function Amount() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Amount"
                Case Languages.Arabic
                    Return "قيمة"
                Case Languages.French_CH
                    Return "Valeur"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function
        ''' <summary>
        ''' Remarks and Description are separate labels, and each language uses a different word for
        ''' each, so a screen that shows both can tell them apart.
        ''' </summary>
        Public Shared Function Remarks() As String
            Select Case Lang
                Case Languages.English_USA
                    Return "Remarks"
                Case Languages.Arabic
                    Return "ملاحظات"
                Case Languages.French_CH
                    Return "Remarques"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

End Class
