' Stand-in for the maker's engine library (SoftexEngine): an item of the engine's lists and combo
' boxes, a text shown to the user and the value (key) behind it.
Namespace SoftexEngine.SoftexCTLS2

    Partial Public Class ListItem
        Public Text As String = ""
        Public Value As Object = Nothing

        Public Sub New(ByVal Text_ As String, ByVal Value_ As Object)
            Text = Text_
            Value = Value_
        End Sub

        Public Overrides Function ToString() As String
            Return Text
        End Function
    End Class

End Namespace
