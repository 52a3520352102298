Imports Xunit
Imports MC_SharedTranslation
Imports SoftexEngine

''' <summary>The texts follow the engine's current language, and fall back when it has none.</summary>
<Collection("Lang")>
Public Class TranslationTests

    <Fact>
    Public Sub TextFollowsTheLanguageAndFallsBack()
        Try
            Lang = Languages.Arabic
            Assert.Equal("ملف الحسابات الحالى", MC_Translation.Keyword_Current_Accounting_File())
            Lang = Languages.English
            Assert.Equal("Active Accounting Book", MC_Translation.Keyword_Current_Accounting_File())
            Lang = Languages.French
            Assert.Equal("Fichier comptable actuel", MC_Translation.Keyword_Current_Accounting_File())
            ' The exam texts have no French: they fall back to an empty text.
            Assert.Equal("", Online_Examination_Translation.Keyword_Help_Space())
            ' A language outside the three: the fallback is empty.
            Lang = CType(2, Languages)
            Assert.Equal("", MC_Translation.Keyword_Current_Accounting_File())
        Finally
            Lang = Languages.Arabic
        End Try
    End Sub

End Class
