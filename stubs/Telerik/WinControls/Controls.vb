' Stand-in for Telerik UI for WinForms (Telerik.WinControls.UI: the plain controls), which can't
' be had here. Written from the project's callers: each Rad control is the WinForms control it
' looks like, with the Telerik names the designers and code set on it.
Imports System.ComponentModel
Imports Telerik.WinControls
Imports Telerik.WinControls.Enumerations

Namespace Telerik.WinControls.UI

#Region "Button"
    ''' <summary>The element of a RadButton that draws it; its colours are the button's.</summary>
    Partial Public Class RadButtonElement
        Inherits RadElement

        Friend Sub New(ByVal owner As Control)
            MyBase.New(owner)
        End Sub
    End Class

    ''' <summary>A push button (a WinForms Button).</summary>
    Partial Public Class RadButton
        Inherits Button

        Private ReadOnly _root As RootRadElement
        Private ReadOnly _buttonElement As RadButtonElement

        Public Sub New()
            _root = New RootRadElement(Me)
            _buttonElement = New RadButtonElement(Me)
        End Sub

        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        <Browsable(False)>
        Public ReadOnly Property ButtonElement As RadButtonElement
            Get
                Return _buttonElement
            End Get
        End Property

        ''' <summary>Where the image sits (WinForms' ImageAlign).</summary>
        Public Property ImageAlignment As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(ByVal value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property

        ''' <summary>Where the text sits (WinForms' TextAlign).</summary>
        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        ''' <summary>The theme's name; kept, the stand-in draws every theme the WinForms way.</summary>
        Public Property ThemeName As String = ""
    End Class
#End Region

#Region "Label"
    ''' <summary>A label (a WinForms Label).</summary>
    Partial Public Class RadLabel
        Inherits Label

        Private ReadOnly _root As RootRadElement

        Public Sub New()
            _root = New RootRadElement(Me)
            AutoSize = True
        End Sub

        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        Public Property ImageAlignment As ContentAlignment
            Get
                Return ImageAlign
            End Get
            Set(ByVal value As ContentAlignment)
                ImageAlign = value
            End Set
        End Property

        Public Property ThemeName As String = ""
    End Class
#End Region

#Region "Panel"
    ''' <summary>A panel (a WinForms Panel) that also shows its Text.</summary>
    Partial Public Class RadPanel
        Inherits Panel

        Private ReadOnly _root As RootRadElement
        Private _textAlignment As ContentAlignment = ContentAlignment.MiddleLeft

        Public Sub New()
            _root = New RootRadElement(Me)
            SetStyle(ControlStyles.ResizeRedraw, True)
        End Sub

        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        <Browsable(True), EditorBrowsable(EditorBrowsableState.Always), DesignerSerializationVisibility(DesignerSerializationVisibility.Visible)>
        Public Overrides Property Text As String
            Get
                Return MyBase.Text
            End Get
            Set(ByVal value As String)
                MyBase.Text = value
                Invalidate()
            End Set
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return _textAlignment
            End Get
            Set(ByVal value As ContentAlignment)
                _textAlignment = value
                Invalidate()
            End Set
        End Property

        Public Property ThemeName As String = ""

        Protected Overrides Sub OnPaint(ByVal e As PaintEventArgs)
            MyBase.OnPaint(e)
            If String.IsNullOrEmpty(Text) Then Return
            Dim flags As TextFormatFlags = TextFormatFlags.WordBreak Or TextFormatFlags.EndEllipsis
            Select Case _textAlignment
                Case ContentAlignment.TopLeft, ContentAlignment.MiddleLeft, ContentAlignment.BottomLeft
                    flags = flags Or TextFormatFlags.Left
                Case ContentAlignment.TopCenter, ContentAlignment.MiddleCenter, ContentAlignment.BottomCenter
                    flags = flags Or TextFormatFlags.HorizontalCenter
                Case Else
                    flags = flags Or TextFormatFlags.Right
            End Select
            Select Case _textAlignment
                Case ContentAlignment.TopLeft, ContentAlignment.TopCenter, ContentAlignment.TopRight
                    flags = flags Or TextFormatFlags.Top
                Case ContentAlignment.MiddleLeft, ContentAlignment.MiddleCenter, ContentAlignment.MiddleRight
                    flags = flags Or TextFormatFlags.VerticalCenter
                Case Else
                    flags = flags Or TextFormatFlags.Bottom
            End Select
            If RightToLeft = RightToLeft.Yes Then flags = flags Or TextFormatFlags.RightToLeft
            TextRenderer.DrawText(e.Graphics, Text, Font, DisplayRectangle, ForeColor, flags)
        End Sub
    End Class
#End Region

#Region "CheckBox"
    ''' <summary>Tells the new state of a check box.</summary>
    Partial Public Class StateChangedEventArgs
        Inherits EventArgs

        Public ReadOnly Property ToggleState As ToggleState

        Public Sub New(ByVal state As ToggleState)
            ToggleState = state
        End Sub
    End Class

    Public Delegate Sub StateChangedEventHandler(ByVal sender As Object, ByVal args As StateChangedEventArgs)

    ''' <summary>A check box (a WinForms CheckBox) that tells its ToggleState.</summary>
    Partial Public Class RadCheckBox
        Inherits CheckBox

        Private ReadOnly _root As RootRadElement

        ''' <summary>Raised after the box is toggled, by the user or by code.</summary>
        Public Event ToggleStateChanged As StateChangedEventHandler

        Public Sub New()
            _root = New RootRadElement(Me)
        End Sub

        <Browsable(False)>
        Public ReadOnly Property RootElement As RootRadElement
            Get
                Return _root
            End Get
        End Property

        Public Property ToggleState As ToggleState
            Get
                Select Case CheckState
                    Case CheckState.Checked : Return ToggleState.On
                    Case CheckState.Indeterminate : Return ToggleState.Indeterminate
                    Case Else : Return ToggleState.Off
                End Select
            End Get
            Set(ByVal value As ToggleState)
                Select Case value
                    Case ToggleState.On : CheckState = CheckState.Checked
                    Case ToggleState.Indeterminate : CheckState = CheckState.Indeterminate
                    Case Else : CheckState = CheckState.Unchecked
                End Select
            End Set
        End Property

        Public Property TextAlignment As ContentAlignment
            Get
                Return TextAlign
            End Get
            Set(ByVal value As ContentAlignment)
                TextAlign = value
            End Set
        End Property

        Public Property ThemeName As String = ""

        Private _lastState As ToggleState = ToggleState.Off

        ' Mono raises CheckedChanged without CheckStateChanged when Checked is set, so both are
        ' watched and the event goes out once per new state.
        Protected Overrides Sub OnCheckStateChanged(ByVal e As EventArgs)
            MyBase.OnCheckStateChanged(e)
            RaiseToggleStateChanged()
        End Sub

        Protected Overrides Sub OnCheckedChanged(ByVal e As EventArgs)
            MyBase.OnCheckedChanged(e)
            RaiseToggleStateChanged()
        End Sub

        Private Sub RaiseToggleStateChanged()
            Dim state As ToggleState = ToggleState
            If state = _lastState Then Return
            _lastState = state
            RaiseEvent ToggleStateChanged(Me, New StateChangedEventArgs(state))
        End Sub
    End Class
#End Region

#Region "Form"
    ''' <summary>
    ''' A form (a WinForms Form). FormBehavior is Telerik's title-bar painter; the stand-in keeps
    ''' the value and leaves the title bar to the window manager.
    ''' </summary>
    Partial Public Class RadForm
        Inherits Form
        Implements ISupportInitialize

        <Browsable(False), DefaultValue(CType(Nothing, Object))>
        Public Property FormBehavior As Object

        Public Property ThemeName As String = ""

        Public Overridable Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Overridable Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class
#End Region

End Namespace
