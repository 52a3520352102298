' Stand-in for the maker's engine library (SoftexEngine): its "please wait" form.
' Written from the callers: FrmLoading_Wait.ShowForm_Custom() shows it before a long piece of work
' on the calling thread, FrmLoading_Wait.CloseForm_Custom() closes it afterwards.
Namespace SoftexEngine

    ''' <summary>A small borderless form saying "Please Wait..." in the middle of the screen.</summary>
    Public Class FrmLoading_Wait
        Inherits System.Windows.Forms.Form

        Private Shared CurrentForm As FrmLoading_Wait = Nothing

        Public Sub New()
            Dim lblWait As New System.Windows.Forms.Label
            lblWait.Dock = System.Windows.Forms.DockStyle.Fill
            lblWait.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
            lblWait.Text = "Please Wait..."
            Me.Controls.Add(lblWait)
            Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
            Me.ControlBox = False
            Me.ShowInTaskbar = False
            Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
            Me.ClientSize = New System.Drawing.Size(220, 60)
            Me.TopMost = True
        End Sub

#Region "Show And Close"
        ''' <summary>Shows the form (once) and paints it, so it is seen while the caller works.</summary>
        Public Shared Sub ShowForm_Custom()
            Try
                If CurrentForm Is Nothing OrElse CurrentForm.IsDisposed Then
                    CurrentForm = New FrmLoading_Wait
                End If
                CurrentForm.Show()
                CurrentForm.Refresh()
            Catch ex As Exception
                LogError(ex.ToString & " :: @FrmLoading_Wait.ShowForm_Custom")
            End Try
        End Sub

        ''' <summary>Closes the form that ShowForm_Custom showed; nothing when none is shown.</summary>
        Public Shared Sub CloseForm_Custom()
            Try
                If CurrentForm IsNot Nothing Then
                    CurrentForm.Close()
                    CurrentForm.Dispose()
                    CurrentForm = Nothing
                End If
            Catch ex As Exception
                LogError(ex.ToString & " :: @FrmLoading_Wait.CloseForm_Custom")
            End Try
        End Sub
#End Region

    End Class

End Namespace
