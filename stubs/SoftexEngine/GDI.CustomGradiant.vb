' Stand-in for the maker's engine library (SoftexEngine): a two-colour gradient painter for panels.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace SoftexEngine.GDI

    ''' <summary>
    ''' Paints the control that raises Paint with a top-to-bottom gradient from Color1 to Color2.
    ''' Hooked up with AddHandler control.Paint, AddressOf painter.CustomGradiant.
    ''' </summary>
    Partial Public Class CustomGradiant
        Public Color1 As Color = Color.White
        Public Color2 As Color = Color.Gainsboro

        Public Sub CustomGradiant(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim Rect As Rectangle = CType(sender, Control).ClientRectangle
            If Rect.Width <= 0 OrElse Rect.Height <= 0 Then Exit Sub
            Using Brush As New LinearGradientBrush(Rect, Color1, Color2, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(Brush, Rect)
            End Using
        End Sub
    End Class

End Namespace
