' Stand-in for the maker's engine library (SoftexEngine): an optional yes/no value, as the callers
' build it (New OptionalBoolean(Enabled, Value)) and read it (.Enabled, .Value).
Namespace SoftexEngine.OptionalParameters

    ''' <summary>A yes/no value that is only meant when Enabled is True.</summary>
    Public Class OptionalBoolean
        Public Enabled As Boolean = False
        Public Value As Boolean = False

        Public Sub New()
        End Sub

        Public Sub New(ByVal Enabled_ As Boolean, ByVal Value_ As Boolean)
            Enabled = Enabled_
            Value = Value_
        End Sub
    End Class

End Namespace
