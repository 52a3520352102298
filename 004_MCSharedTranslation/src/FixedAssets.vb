' Returns the localized caption for an asset category field. The caption is picked by the current
' Lang from Arabic, US English or Swiss French, and any other value falls back to
' Keyword_Not_Specified.
Imports SoftexEngine
Partial Public Class MC_Translation


    Public Class FixedAssets
        Public Shared Function Asset_Category() As String
            Select Case Lang

                Case Languages.English_USA
                    Return "Category"
                Case Languages.Arabic
                    Return "التصنيف"
                Case Languages.French_CH
                    Return "catégorie"
                Case Else
                    Return Keyword_Not_Specified()
            End Select
        End Function

    End Class

End Class
