' Stand-in for the maker's engine library (SoftexEngine): the silver gradient that panels are
' painted with (AddHandler panel.Paint, AddressOf GDI.SilverGradiant).
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms

Namespace SoftexEngine.GDI

    Public Module SilverPainter

        ''' <summary>Paints the control that raises Paint with a top-to-bottom silver gradient.</summary>
        Public Sub SilverGradiant(ByVal sender As Object, ByVal e As PaintEventArgs)
            Dim Rect As Rectangle = CType(sender, Control).ClientRectangle
            If Rect.Width <= 0 OrElse Rect.Height <= 0 Then Exit Sub
            Using Brush As New LinearGradientBrush(Rect, Color.WhiteSmoke, Color.Silver, LinearGradientMode.Vertical)
                e.Graphics.FillRectangle(Brush, Rect)
            End Using
        End Sub

    End Module

End Namespace
