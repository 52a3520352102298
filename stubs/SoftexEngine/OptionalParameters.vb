' Stand-in for the maker's engine library (SoftexEngine): its optional values, a value together with
' whether it is given (a filter that is on or off, a result that may be missing).
' Only the members that the project's files call, written from those callers (OptionalString is in
' OptionalParameters.OptionalString.vb).
Namespace SoftexEngine.OptionalParameters

    ''' <summary>A whole number that is given (Enabled) or not.</summary>
    Public Class OptionalInteger
        Public Enabled As Boolean
        Public Value As Integer

        Public Sub New(ByVal Enabled_ As Boolean, ByVal Value_ As Integer)
            Enabled = Enabled_
            Value = Value_
        End Sub
    End Class

    ''' <summary>A decimal amount that is given (Enabled) or not.</summary>
    Public Class OptionalDecimal
        Public Enabled As Boolean
        Public Value As Decimal

        Public Sub New(ByVal Enabled_ As Boolean, ByVal Value_ As Decimal)
            Enabled = Enabled_
            Value = Value_
        End Sub
    End Class

End Namespace
