' Stand-in for Telerik Reporting (Telerik.Reporting.Drawing.Shapes), which can't be had: the kind
' of shape a Shape item draws (a line and its direction). It holds what is set; nothing is
' rendered. Written from the project's callers only.
Namespace Telerik.Reporting.Drawing.Shapes

    ''' <summary>Which way a line runs: EW across, NS down, NWSE and NESW the diagonals.</summary>
    Public Enum LineDirection
        EW
        NS
        NWSE
        NESW
    End Enum

    ''' <summary>The kind of a shape.</summary>
    Partial Public MustInherit Class ShapeBase
    End Class

    ''' <summary>A straight line across the shape's box.</summary>
    Partial Public Class LineShape
        Inherits ShapeBase

        Public ReadOnly Direction As LineDirection

        Public Sub New(ByVal Direction As LineDirection)
            Me.Direction = Direction
        End Sub
    End Class

End Namespace
