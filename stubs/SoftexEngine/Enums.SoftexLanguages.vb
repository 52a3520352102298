' Stand-in for the maker's engine library (SoftexEngine): the language enum of the Enums namespace,
' compared with Lang (same numbers as Languages: 0 Arabic, 1 English).
Namespace SoftexEngine.Enums

    Public Enum SoftexLanguages
        Arabic = 0
        English = 1
    End Enum

End Namespace
