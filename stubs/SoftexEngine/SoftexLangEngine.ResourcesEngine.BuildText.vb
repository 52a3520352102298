' Stand-in for the maker's language engine (SoftexLangEngine): BuildText without a tool tip (the
' rest of ResourcesEngine is in SoftexLangEngine.ResourcesEngine.vb).
Namespace SoftexLangEngine

    Partial Public Class ResourcesEngine

        ''' <summary>Adds one text that has no tool tip.</summary>
        Public Sub BuildText(ByVal Key As String, ByVal Type As TextType, ByVal Text As String)
            BuildText(Key, Type, Text, "")
        End Sub

    End Class

End Namespace
