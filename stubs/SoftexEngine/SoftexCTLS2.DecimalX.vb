' Stand-in for the maker's engine library (SoftexEngine): DecimalX, a text box for an amount.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    ''' <summary>
    ''' A text box that takes only digits, one decimal point and a leading minus, and gives its number
    ''' as Value. MinValue/MaxValue bound it when they differ (both 0: no bounds); FormatString shows it
    ''' on leaving the box.
    ''' </summary>
    Partial Public Class DecimalX
        Inherits TextBox

        Public Property FormatString As String = ""
        Public Property MinValue As Decimal = 0
        Public Property MaxValue As Decimal = 0

        ''' <summary>The number typed (kept within MinValue..MaxValue when they are set); 0 while the box is empty.</summary>
        Public Property Value As Decimal
            Get
                Dim V As Decimal = 0
                Decimal.TryParse(Me.Text.Trim, Globalization.NumberStyles.Number, Globalization.CultureInfo.InvariantCulture, V)
                If MinValue <> MaxValue Then V = Math.Min(Math.Max(V, MinValue), MaxValue)
                Return V
            End Get
            Set(ByVal V As Decimal)
                Me.Text = V.ToString(FormatString, Globalization.CultureInfo.InvariantCulture)
            End Set
        End Property

        Protected Overrides Sub OnKeyPress(ByVal e As KeyPressEventArgs)
            If Not (Char.IsDigit(e.KeyChar) OrElse Char.IsControl(e.KeyChar) OrElse (e.KeyChar = "-"c AndAlso Me.SelectionStart = 0) OrElse
                    (e.KeyChar = "."c AndAlso Not Me.Text.Contains("."))) Then e.Handled = True
            MyBase.OnKeyPress(e)
        End Sub

        Protected Overrides Sub OnLeave(ByVal e As EventArgs)
            Me.Value = Me.Value
            MyBase.OnLeave(e)
        End Sub

    End Class

End Namespace
