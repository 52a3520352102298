' Stand-in for Telerik UI for WinForms (the rest of RadButton is in Controls.vb): the designer's
' BeginInit/EndInit around a RadButton's settings, which 003's base forms (AddBase, BlankDocBase,
' ChildBase) call. The button has nothing to defer, so both do nothing.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Partial Public Class RadButton
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
