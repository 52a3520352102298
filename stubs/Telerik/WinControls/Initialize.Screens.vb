' Stand-in for Telerik UI for WinForms: the designer's BeginInit/EndInit around the settings of a
' RadListControl, RadTreeView and RadCheckBox, which 003's screens call (FrmFilterComboItems,
' FrmTreeQuickSearch, FrmClientsItemsReservations). These controls have nothing to defer, so both
' do nothing. The rest of each class is in Containers.vb and Controls.vb.
Imports System.ComponentModel

Namespace Telerik.WinControls.UI

    Partial Public Class RadListControl
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Partial Public Class RadTreeView
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

    Partial Public Class RadCheckBox
        Implements ISupportInitialize

        Public Sub BeginInit() Implements ISupportInitialize.BeginInit
        End Sub

        Public Sub EndInit() Implements ISupportInitialize.EndInit
        End Sub
    End Class

End Namespace
