' Stand-in for the maker's engine library (SoftexEngine): LongX's bounds, which the designers set
' (the rest of LongX is in SoftexCTLS2.LongX.vb).
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    Partial Public Class LongX

        ''' <summary>The smallest and largest number the box keeps; both 0 (as the designers set them): no bounds.</summary>
        Public Property MinValue As Long = 0
        Public Property MaxValue As Long = 0

        ''' <summary>On leaving the box a number outside MinValue..MaxValue is brought to the nearer bound.</summary>
        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            If MinValue <> MaxValue Then Me.Value = Math.Min(Math.Max(Me.Value, MinValue), MaxValue)
            MyBase.OnLeave(e)
        End Sub

    End Class

End Namespace
