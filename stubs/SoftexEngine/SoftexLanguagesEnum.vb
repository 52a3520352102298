' Stand-in for the maker's engine library (SoftexEngine): the short spelling of the language enum
' that the callers compare with Lang (same numbers as Languages: 0 Arabic, 1 English, 3 French).
Namespace SoftexEngine

    Public Enum SoftexLanguagesEnum
        Ar = 0
        En = 1
        Fr = 3
    End Enum

End Namespace
