' Stand-in for Telerik UI for WinForms (Telerik.WinControls), which can't be had here.
' Written from the project's callers only: the property system (RadProperty, RadObject) that the
' grid columns and the engine's ColumnProperties.TagProperty use, and the plain elements
' (RootElement, ButtonElement ...) that the designers set. Each element forwards to the WinForms
' control it stands on.

Namespace Telerik.WinControls

    ''' <summary>Whether an element shows (the callers compare it with 0 for Visible).</summary>
    Public Enum ElementVisibility
        Visible = 0
        Collapsed = 2
    End Enum

    ''' <summary>The default value of a registered property.</summary>
    Partial Public Class RadPropertyMetadata
        Public Property DefaultValue As Object

        Public Sub New(ByVal defaultValue As Object)
            Me.DefaultValue = defaultValue
        End Sub
    End Class

    ''' <summary>
    ''' A named property that any RadObject can hold a value for (GetValue/SetValue), like a
    ''' column's Tag that the engine registers as ColumnProperties.TagProperty.
    ''' </summary>
    Partial Public Class RadProperty
        Public ReadOnly Property Name As String
        Public ReadOnly Property Metadata As RadPropertyMetadata

        Private Sub New(ByVal name As String, ByVal metadata As RadPropertyMetadata)
            Me.Name = name
            Me.Metadata = metadata
        End Sub

        ''' <summary>The value GetValue gives while none was set.</summary>
        Public ReadOnly Property DefaultValue As Object
            Get
                Return Metadata.DefaultValue
            End Get
        End Property

        Public Shared Function Register(ByVal name As String, ByVal propertyType As Type, ByVal ownerType As Type, ByVal typeMetadata As RadPropertyMetadata) As RadProperty
            Return New RadProperty(name, typeMetadata)
        End Function

        Public Overrides Function ToString() As String
            Return Name
        End Function
    End Class

    ''' <summary>Says which property of a RadObject changed.</summary>
    Partial Public Class RadPropertyChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property [Property] As RadProperty

        Public Sub New(ByVal [property] As RadProperty)
            Me.Property = [property]
        End Sub
    End Class

    Public Delegate Sub RadPropertyChangedEventHandler(ByVal sender As Object, ByVal e As RadPropertyChangedEventArgs)

    ''' <summary>
    ''' An object that keeps values by RadProperty and tells when one changes.
    ''' </summary>
    Partial Public Class RadObject
        Private ReadOnly _values As New Dictionary(Of RadProperty, Object)

        Public Event RadPropertyChanged As RadPropertyChangedEventHandler

        ''' <summary>The value set for the property, or its default value.</summary>
        Public Overridable Function GetValue(ByVal [property] As RadProperty) As Object
            Dim value As Object = Nothing
            If _values.TryGetValue([property], value) Then Return value
            Return [property].DefaultValue
        End Function

        Public Overridable Sub SetValue(ByVal [property] As RadProperty, ByVal value As Object)
            Dim oldValue As Object = GetValue([property])
            _values([property]) = value
            If Not Object.Equals(oldValue, value) Then
                OnPropertyChanged(New RadPropertyChangedEventArgs([property]))
            End If
        End Sub

        Protected Overridable Sub OnPropertyChanged(ByVal e As RadPropertyChangedEventArgs)
            RaiseEvent RadPropertyChanged(Me, e)
        End Sub
    End Class

    ''' <summary>
    ''' A visual part of a control. Here it forwards its colours, padding and visibility to the
    ''' WinForms control it belongs to (when there is one), and keeps them otherwise.
    ''' </summary>
    Partial Public Class RadElement
        Inherits RadObject

        Friend OwnerControl As Control
        Private _foreColor As Color = Color.Empty
        Private _backColor As Color = Color.Empty
        Private _padding As Padding = Padding.Empty
        Private _font As Font
        Private _visibility As ElementVisibility = ElementVisibility.Visible
        Private _enabled As Boolean = True
        Private _text As String = ""

        Public Sub New()
        End Sub

        Friend Sub New(ByVal owner As Control)
            OwnerControl = owner
        End Sub

        Public Overridable Property ForeColor As Color
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.ForeColor
                Return _foreColor
            End Get
            Set(ByVal value As Color)
                _foreColor = value
                If OwnerControl IsNot Nothing Then OwnerControl.ForeColor = value
            End Set
        End Property

        Public Overridable Property BackColor As Color
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.BackColor
                Return _backColor
            End Get
            Set(ByVal value As Color)
                _backColor = value
                If OwnerControl IsNot Nothing Then OwnerControl.BackColor = value
            End Set
        End Property

        Public Overridable Property Padding As Padding
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.Padding
                Return _padding
            End Get
            Set(ByVal value As Padding)
                _padding = value
                If OwnerControl IsNot Nothing Then OwnerControl.Padding = value
            End Set
        End Property

        Public Overridable Property Font As Font
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.Font
                Return _font
            End Get
            Set(ByVal value As Font)
                _font = value
                If OwnerControl IsNot Nothing Then OwnerControl.Font = value
            End Set
        End Property

        Public Overridable Property Text As String
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.Text
                Return _text
            End Get
            Set(ByVal value As String)
                _text = value
                If OwnerControl IsNot Nothing Then OwnerControl.Text = value
            End Set
        End Property

        Public Overridable Property Visibility As ElementVisibility
            Get
                If OwnerControl IsNot Nothing Then Return If(OwnerControl.Visible, ElementVisibility.Visible, ElementVisibility.Collapsed)
                Return _visibility
            End Get
            Set(ByVal value As ElementVisibility)
                _visibility = value
                If OwnerControl IsNot Nothing Then OwnerControl.Visible = (value = ElementVisibility.Visible)
            End Set
        End Property

        Public Overridable Property Enabled As Boolean
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.Enabled
                Return _enabled
            End Get
            Set(ByVal value As Boolean)
                _enabled = value
                If OwnerControl IsNot Nothing Then OwnerControl.Enabled = value
            End Set
        End Property

        Public Overridable ReadOnly Property Size As Size
            Get
                If OwnerControl IsNot Nothing Then Return OwnerControl.Size
                Return Size.Empty
            End Get
        End Property
    End Class

    ''' <summary>The root element of a Rad control: the control itself.</summary>
    Partial Public Class RootRadElement
        Inherits RadElement

        Friend Sub New(ByVal owner As Control)
            MyBase.New(owner)
        End Sub
    End Class

End Namespace

Namespace Telerik.WinControls.Enumerations

    ''' <summary>The state of a check box.</summary>
    Public Enum ToggleState
        Off = 0
        [On] = 1
        Indeterminate = 2
    End Enum

End Namespace
