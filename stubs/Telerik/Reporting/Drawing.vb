' Stand-in for Telerik Reporting (Telerik.Reporting.Drawing), which can't be had: the measures,
' alignments and styles that the report designers and code set. It holds what is set; nothing is
' rendered. Written from the project's callers only.
Namespace Telerik.Reporting.Drawing

#Region "Enums"
    ''' <summary>The unit a measure is given in.</summary>
    Public Enum UnitType
        Pixel
        Point
        Pica
        Inch
        Mm
        Cm
    End Enum

    Public Enum HorizontalAlign
        Left
        Center
        Right
        Justify
    End Enum

    Public Enum VerticalAlign
        Top
        Middle
        Bottom
    End Enum

    Public Enum BorderType
        None
        Solid
        Dashed
        Dotted
        [Double]
    End Enum

    ''' <summary>How a PictureBox fits its image.</summary>
    Public Enum ImageSizeMode
        AutoSize
        Center
        Normal
        ScaleProportional
        Stretch
    End Enum
#End Region

#Region "Measures"
    ''' <summary>
    ''' A length with its unit. A bare number is taken in points, as the callers' paper widths
    ''' imply (1530 for a 54 cm page, about 28.3 a cm).
    ''' </summary>
    Public Structure Unit
        Public ReadOnly Value As Double
        Public ReadOnly Type As UnitType

        Public Sub New(ByVal value As Double)
            Me.New(value, UnitType.Point)
        End Sub

        Public Sub New(ByVal value As Double, ByVal type As UnitType)
            Me.Value = value
            Me.Type = type
        End Sub

        ''' <summary>Points in one of the unit.</summary>
        Private Shared Function PointsPer(ByVal type As UnitType) As Double
            Select Case type
                Case UnitType.Pixel : Return 72.0 / 96.0
                Case UnitType.Pica : Return 12.0
                Case UnitType.Inch : Return 72.0
                Case UnitType.Mm : Return 72.0 / 25.4
                Case UnitType.Cm : Return 72.0 / 2.54
                Case Else : Return 1.0
            End Select
        End Function

        ''' <summary>The same length in another unit.</summary>
        Public Function [To](ByVal type As UnitType) As Unit
            Return New Unit(Value * PointsPer(Me.Type) / PointsPer(type), type)
        End Function

        ''' <summary>The sum, in this measure's unit.</summary>
        Public Function Add(ByVal other As Unit) As Unit
            Return New Unit(Value + other.To(Type).Value, Type)
        End Function

        ''' <summary>The difference, in this measure's unit.</summary>
        Public Function Subtract(ByVal other As Unit) As Unit
            Return New Unit(Value - other.To(Type).Value, Type)
        End Function

        Public Shared Operator +(ByVal a As Unit, ByVal b As Unit) As Unit
            Return a.Add(b)
        End Operator

        Public Shared Operator -(ByVal a As Unit, ByVal b As Unit) As Unit
            Return a.Subtract(b)
        End Operator

        Public Overrides Function ToString() As String
            Return Value.ToString(Globalization.CultureInfo.InvariantCulture) & Type.ToString.ToLowerInvariant
        End Function
    End Structure

    ''' <summary>A width and a height.</summary>
    Public Structure SizeU
        Public Width As Unit
        Public Height As Unit

        Public Sub New(ByVal width As Unit, ByVal height As Unit)
            Me.Width = width
            Me.Height = height
        End Sub
    End Structure

    ''' <summary>A position from the left and top of the item's container.</summary>
    Public Structure PointU
        Public X As Unit
        Public Y As Unit

        Public Sub New(ByVal x As Unit, ByVal y As Unit)
            Me.X = x
            Me.Y = y
        End Sub
    End Structure
#End Region

#Region "Style"
    ''' <summary>The font of a style. Size is a measure (points).</summary>
    Partial Public Class Font
        Public Name As String = "Arial"
        Public Size As New Unit(10, UnitType.Point)
        Public Bold As Boolean
        Public Italic As Boolean
        Public Underline As Boolean
        Public Strikeout As Boolean
    End Class

    ''' <summary>
    ''' A value for each edge of an item; an edge not set on its own takes Default.
    ''' </summary>
    Partial Public Class EdgeValues(Of T As Structure)
        Private _default As T
        Private _left, _right, _top, _bottom As Nullable(Of T)

        Public Sub New(ByVal initial As T)
            _default = initial
        End Sub

        Public Property [Default] As T
            Get
                Return _default
            End Get
            Set(ByVal value As T)
                _default = value
            End Set
        End Property

        Public Property Left As T
            Get
                Return If(_left.HasValue, _left.Value, _default)
            End Get
            Set(ByVal value As T)
                _left = value
            End Set
        End Property

        Public Property Right As T
            Get
                Return If(_right.HasValue, _right.Value, _default)
            End Get
            Set(ByVal value As T)
                _right = value
            End Set
        End Property

        Public Property Top As T
            Get
                Return If(_top.HasValue, _top.Value, _default)
            End Get
            Set(ByVal value As T)
                _top = value
            End Set
        End Property

        Public Property Bottom As T
            Get
                Return If(_bottom.HasValue, _bottom.Value, _default)
            End Get
            Set(ByVal value As T)
                _bottom = value
            End Set
        End Property
    End Class

    ''' <summary>How an item looks: font, alignment, colours, borders, padding, visibility.</summary>
    Partial Public Class Style
        Public ReadOnly Font As New Font
        Public TextAlign As HorizontalAlign = HorizontalAlign.Left
        Public VerticalAlign As VerticalAlign = VerticalAlign.Top
        Public Color As Color = Color.Black
        Public BackgroundColor As Color = Color.Transparent
        Public ReadOnly BorderStyle As New EdgeValues(Of BorderType)(BorderType.None)
        Public ReadOnly BorderWidth As New EdgeValues(Of Unit)(New Unit(1, UnitType.Point))
        Public ReadOnly BorderColor As New EdgeValues(Of Color)(Color.Black)
        Public ReadOnly Padding As New EdgeValues(Of Unit)(New Unit(0, UnitType.Point))
        Public Visible As Boolean = True
    End Class

    ''' <summary>Picks the items a style rule applies to.</summary>
    Public Interface ISelector
        Function Matches(ByVal item As ReportItemBase) As Boolean
    End Interface

    ''' <summary>Selects the items whose StyleName is the given name.</summary>
    Partial Public Class StyleSelector
        Implements ISelector

        Public ReadOnly StyleName As String

        Public Sub New(ByVal styleName As String)
            Me.StyleName = styleName
        End Sub

        Public Function Matches(ByVal item As ReportItemBase) As Boolean Implements ISelector.Matches
            Dim tb As TextBox = TryCast(item, TextBox)
            Return tb IsNot Nothing AndAlso String.Equals(tb.StyleName, StyleName, StringComparison.OrdinalIgnoreCase)
        End Function
    End Class

    ''' <summary>A style applied to the items its selectors pick (a report's StyleSheet).</summary>
    Partial Public Class StyleRule
        Public ReadOnly Selectors As New ItemList(Of ISelector)
        Public ReadOnly Style As New Style
    End Class

    ''' <summary>A list that also takes an array at once, as the designers add.</summary>
    Partial Public Class ItemList(Of T)
        Inherits Collections.ObjectModel.Collection(Of T)

        Public Sub AddRange(ByVal items As IEnumerable(Of T))
            For Each i As T In items
                Add(i)
            Next
        End Sub
    End Class
#End Region

End Namespace
