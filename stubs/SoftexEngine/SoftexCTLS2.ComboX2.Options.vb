' Stand-in for the maker's engine library (SoftexEngine): ComboX2's two options that the designers
' set (the rest of ComboX2 is in SoftexCTLS2.ComboX2.vb).
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine.SoftexCTLS2

    Partial Public Class ComboX2

        Private _FreeEdit As Boolean = False

        ''' <summary>When True, the user may type any text; when False, only pick from the list.</summary>
        Public Property FreeEdit As Boolean
            Get
                Return _FreeEdit
            End Get
            Set(ByVal value As Boolean)
                _FreeEdit = value
                Me.DropDownStyle = If(value, ComboBoxStyle.DropDown, ComboBoxStyle.DropDownList)
            End Set
        End Property

        ''' <summary>When True, Delete (or Backspace) clears the selection, leaving nothing selected.</summary>
        Public Property AllowSelectNone As Boolean = False

        Protected Overrides Sub OnKeyDown(ByVal e As KeyEventArgs)
            If AllowSelectNone AndAlso Not _FreeEdit AndAlso (e.KeyCode = Keys.Delete OrElse e.KeyCode = Keys.Back) Then
                Me.SelectedIndex = -1
                e.Handled = True
            End If
            MyBase.OnKeyDown(e)
        End Sub

    End Class

End Namespace
