' Stand-in for the maker's engine library (SoftexEngine): an item of the engine's lists and combo
' boxes, a text shown to the user (MyText) and the value (key) behind it (MyValue), the names the
' project's callers read.
Namespace SoftexEngine.SoftexCTLS2

    Partial Public Class ListItem
        Public MyText As String = ""
        Public MyValue As Object = Nothing

        Public Sub New(ByVal Text_ As String, ByVal Value_ As Object)
            MyText = Text_
            MyValue = Value_
        End Sub

        Public Overrides Function ToString() As String
            Return MyText
        End Function
    End Class

End Namespace
