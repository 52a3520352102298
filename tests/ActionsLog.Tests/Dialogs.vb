Imports System.Windows.Forms

''' <summary>
''' Answers the modal windows a test's action opens, as a user would: closes message boxes (keeping
''' their texts), types a file name into a save dialog and presses Save, and closes the library's
''' own dialogs after looking at them. It works from a timer on the test's thread, while the modal
''' window runs its message loop.
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Messages As New List(Of String)
    Public SaveAs As String = Nothing
    ''' <summary>Called with a modal form of this name before it is closed.</summary>
    Public ReadOnly OnForm As New Dictionary(Of String, Action(Of Form))
    Private WithEvents Tick As New Timer With {.Interval = 100}

    Public Sub New()
        Tick.Start()
    End Sub

    Private Sub Tick_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Tick.Tick
        For Each F As Form In Application.OpenForms.Cast(Of Form).ToList
            Dim TypeName As String = F.GetType.FullName
            If TypeName.Contains("MessageBoxForm") Then
                Messages.Add(MessageText(F))
                F.Close()
            ElseIf TypeName.Contains("CommonDialog") AndAlso SaveAs IsNot Nothing Then
                Dim NameBox As ComboBox = F.Controls.OfType(Of ComboBox).First(Function(c) Not c.Text.Contains("*."))
                NameBox.Text = SaveAs
                F.Controls.OfType(Of Button).First(Function(b) b.Text = "Save").PerformClick()
            ElseIf OnForm.ContainsKey(F.Name) AndAlso F.Modal Then
                OnForm(F.Name)(F)
                F.Close()
            End If
        Next
    End Sub

    ''' <summary>The text a message box shows (Mono keeps it in a private field of its form).</summary>
    Private Shared Function MessageText(ByVal F As Form) As String
        For Each Fld As Reflection.FieldInfo In F.GetType.GetFields(Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
            If Fld.FieldType Is GetType(String) Then
                Dim V As String = CStr(Fld.GetValue(F))
                If V IsNot Nothing AndAlso V <> F.Text Then Return V
            End If
        Next
        Return F.Text
    End Function

    Public Sub Dispose() Implements IDisposable.Dispose
        Tick.Stop()
        Tick.Dispose()
    End Sub

End Class
