' Stand-in for Telerik Reporting (Telerik.Reporting), which can't be had: the report items that the
' report designers and code build (text boxes, panels, pictures, shapes) and the collection that
' holds them. It holds what is set; nothing is rendered. Written from the project's callers only.
Imports Telerik.Reporting.Drawing

Namespace Telerik.Reporting

    ''' <summary>
    ''' Anything placed in a report: the report itself, its sections and their items. Visible is
    ''' the style's Visible.
    ''' </summary>
    Partial Public MustInherit Class ReportItemBase
        Public Name As String = ""
        Public ReadOnly Style As New Style
        Public ReadOnly Items As ReportItemCollection

        ''' <summary>The item or section that holds this one (the last one it was added to).</summary>
        Public Property Parent As ReportItemBase

        Protected Sub New()
            Items = New ReportItemCollection(Me)
        End Sub

        Public Property Visible As Boolean
            Get
                Return Style.Visible
            End Get
            Set(ByVal value As Boolean)
                Style.Visible = value
            End Set
        End Property

        ''' <summary>The report this item is part of, through its parents.</summary>
        Public ReadOnly Property Report As Report
            Get
                Dim p As ReportItemBase = Me
                While p IsNot Nothing AndAlso TypeOf p IsNot Report
                    p = p.Parent
                End While
                Return CType(p, Report)
            End Get
        End Property
    End Class

    ''' <summary>The items of a report, section or panel; each added item gets this owner as Parent.</summary>
    Partial Public Class ReportItemCollection
        Inherits ItemList(Of ReportItemBase)

        Private ReadOnly _owner As ReportItemBase

        Public Sub New(ByVal owner As ReportItemBase)
            _owner = owner
        End Sub

        Protected Overrides Sub InsertItem(ByVal index As Integer, ByVal item As ReportItemBase)
            MyBase.InsertItem(index, item)
            If item IsNot Nothing Then item.Parent = _owner
        End Sub
    End Class

    ''' <summary>An item with a place and a size in its section; Dock lays it against a side.</summary>
    Partial Public MustInherit Class ReportItem
        Inherits ReportItemBase

        Public Location As PointU
        Public Size As SizeU
        Public Dock As DockStyle = DockStyle.None
        Public Anchor As AnchorStyles = AnchorStyles.Top Or AnchorStyles.Left

        Public Property Width As Unit
            Get
                Return Size.Width
            End Get
            Set(ByVal value As Unit)
                Size = New SizeU(value, Size.Height)
            End Set
        End Property

        Public Property Height As Unit
            Get
                Return Size.Height
            End Get
            Set(ByVal value As Unit)
                Size = New SizeU(Size.Width, value)
            End Set
        End Property
    End Class

    ''' <summary>
    ''' A text cell. Value is a literal text or an expression starting with "=" ("=Field",
    ''' "=sum(Field)", "=Namespace.Class.Function(Field)", "=now()"), held as set. Format is a
    ''' composite format such as "{0:N2}".
    ''' </summary>
    Partial Public Class TextBox
        Inherits ReportItem

        Public Value As String = ""
        Public Format As String = ""
        Public Culture As Global.System.Globalization.CultureInfo
        Public StyleName As String = ""
    End Class

    ''' <summary>A container of other items.</summary>
    Partial Public Class Panel
        Inherits ReportItem
    End Class

    ''' <summary>A picture: Value is an Image (or an expression), Sizing how it fits.</summary>
    Partial Public Class PictureBox
        Inherits ReportItem

        Public Value As Object
        Public Sizing As ImageSizeMode = ImageSizeMode.AutoSize
    End Class

    ''' <summary>A drawn shape (line, rectangle): ShapeType is the kind.</summary>
    Partial Public Class Shape
        Inherits ReportItem

        Public ShapeType As Telerik.Reporting.Drawing.Shapes.ShapeBase
    End Class

End Namespace
