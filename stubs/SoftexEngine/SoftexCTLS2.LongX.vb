' Stand-in for the maker's engine library (SoftexEngine): LongX, a text box for a whole number.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    ''' <summary>A text box that takes only digits (and a leading minus) and gives its number as Value.</summary>
    Partial Public Class LongX
        Inherits TextBox

        ''' <summary>The number typed; 0 while the box is empty.</summary>
        Public Property Value As Long
            Get
                Dim V As Long = 0
                Long.TryParse(Me.Text.Trim, V)
                Return V
            End Get
            Set(ByVal V As Long)
                Me.Text = V.ToString
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse (e.KeyChar = "-"c AndAlso Me.SelectionStart = 0)) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

    End Class

End Namespace
