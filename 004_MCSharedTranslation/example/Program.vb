Imports MC_SharedTranslation
Imports SoftexEngine

''' <summary>Does the host program's part: sets the language, then prints a few texts in it.</summary>
Module Program

    Sub Main()
        For Each language As Languages In {Languages.Arabic, Languages.English, Languages.French}
            Lang = language
            Console.WriteLine(language.ToString & ": " & MC_Translation.Keyword_Current_Accounting_File() & " | " &
                              MC_Translation.Keyword_PleaseEnter() & " | " & MC_Translation.Keyword_Not_Specified())
        Next
    End Sub

End Module
