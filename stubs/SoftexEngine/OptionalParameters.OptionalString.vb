' Stand-in for the maker's engine library (SoftexEngine): an optional text value, as the callers
' build it (New OptionalString(Enabled, Value)) and read it (.Enabled, .Value).
Namespace SoftexEngine.OptionalParameters

    ''' <summary>A text value that is only meant when Enabled is True.</summary>
    Public Class OptionalString
        Public Enabled As Boolean = False
        Public Value As String = ""

        Public Sub New()
        End Sub

        Public Sub New(ByVal Enabled_ As Boolean, ByVal Value_ As String)
            Enabled = Enabled_
            Value = Value_
        End Sub
    End Class

End Namespace
