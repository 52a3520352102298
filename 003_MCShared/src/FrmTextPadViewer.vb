Public Class FrmTextPadViewer

    Public Sub New(ByVal Title_ As String, ByVal Details_ As String, ByVal FormTitle_ As String)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        lblTitle.Text = Title_
        TxtDetails.Text = Details_
        Me.Text = FormTitle_
        ' Makes sure no text shows as selected when the viewer first opens.
        TxtDetails.SelectionLength = 0
    End Sub


    Private Sub btndelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btndelete.Click
        Me.Close()
    End Sub
End Class
