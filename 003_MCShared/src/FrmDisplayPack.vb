''' <summary>
''' Asks whether an inventory report shows its quantities in packs or in units (FastCache opens it
''' when the pack/unit choice is left to the user). Yes = packs, No = units.
''' </summary>
Public Class FrmDisplayPack

    Private Sub btnPack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnPack.Click
        Me.DialogResult = DialogResult.Yes
    End Sub

    Private Sub btnUnit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnUnit.Click
        Me.DialogResult = DialogResult.No
    End Sub

End Class
