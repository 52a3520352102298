' Stand-in for the maker's engine library (SoftexEngine): its message, confirmation and input
' boxes, and the globals a dialog leaves its answer in (UserStr, Startx, Endx).
' Only the members that the project's files call, written from those callers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Dialog answers"
        ''' <summary>The text the last input box (or picking dialog) returned.</summary>
        Public UserStr As String = ""
        ''' <summary>The number (serial, or the start of a range) the last picking dialog returned.</summary>
        Public Startx As Integer = 0
        ''' <summary>The end of the range the last picking dialog returned.</summary>
        Public Endx As Integer = 0
#End Region

#Region "Message boxes"
        ''' <summary>
        ''' Shows a message. IsError shows it as a refusal (error icon) rather than a notice.
        ''' Title is the box's caption; Owner the window it belongs to (Nothing: the active one).
        ''' </summary>
        Public Sub Msg(ByVal Text As String, Optional ByVal Title As String = "", Optional ByVal Owner As IWin32Window = Nothing, Optional ByVal IsError As Boolean = False)
            MessageBox.Show(Owner, Text, Title, MessageBoxButtons.OK, If(IsError, MessageBoxIcon.Error, MessageBoxIcon.Information), MessageBoxDefaultButton.Button1, TextOptions())
        End Sub

        ''' <summary>
        ''' Asks the user to confirm; True when the answer is Yes. DefaultYes chooses which button
        ''' Enter presses.
        ''' </summary>
        Public Function Conf(ByVal Text As String, Optional ByVal DefaultYes As Boolean = True) As Boolean
            Return MessageBox.Show(Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, If(DefaultYes, MessageBoxDefaultButton.Button1, MessageBoxDefaultButton.Button2), TextOptions()) = DialogResult.Yes
        End Function

        ''' <summary>Right-to-left reading for Arabic texts.</summary>
        Private Function TextOptions() As MessageBoxOptions
            If Lang = Languages.Arabic Then Return MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign
            Return CType(0, MessageBoxOptions)
        End Function
#End Region

#Region "Input box"
        ''' <summary>
        ''' Asks the user for a text of at most MaxLength characters (0: no limit), starting from
        ''' DefaultText. True when the user presses OK; the text is then in UserStr. Title is the
        ''' window's caption, Hint a second line under the prompt.
        ''' </summary>
        Public Function getmsg(ByVal Prompt As String, ByVal MaxLength As Integer, ByVal Title As String, ByVal DefaultText As String, Optional ByVal Hint As String = "", Optional ByVal MultiLine As Boolean = False) As Boolean
            Using F As New FrmGetMsg(Prompt, MaxLength, Title, DefaultText, Hint, MultiLine)
                If F.ShowDialog() = DialogResult.OK Then
                    UserStr = F.TxtValue.Text
                    Return True
                End If
                Return False
            End Using
        End Function

        ''' <summary>The input box getmsg shows: a prompt, a text box, OK and Cancel.</summary>
        Public Class FrmGetMsg
            Inherits Form

            Public ReadOnly TxtValue As New TextBox
            Private ReadOnly LblPrompt As New Label
            Private ReadOnly BtnOK As New Button
            Private ReadOnly BtnCancel As New Button

            Public Sub New(ByVal Prompt As String, ByVal MaxLength As Integer, ByVal Title As String, ByVal DefaultText As String, ByVal Hint As String, ByVal MultiLine As Boolean)
                Me.Name = "FrmGetMsg"
                Me.Text = Title
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Me.StartPosition = FormStartPosition.CenterParent
                Me.MinimizeBox = False
                Me.MaximizeBox = False
                Me.ClientSize = New Size(420, If(MultiLine, 220, 130))
                If Lang = Languages.Arabic Then Me.RightToLeft = RightToLeft.Yes
                LblPrompt.Text = Prompt & If(Hint Is Nothing OrElse Hint.Length = 0, "", Environment.NewLine & Hint)
                LblPrompt.SetBounds(10, 8, 400, 36)
                TxtValue.Name = "TxtValue"
                TxtValue.Multiline = MultiLine
                If MaxLength > 0 Then TxtValue.MaxLength = MaxLength
                TxtValue.Text = DefaultText
                TxtValue.SetBounds(10, 48, 400, If(MultiLine, 120, 22))
                BtnOK.Name = "BtnOK"
                BtnOK.Text = "OK"
                BtnOK.DialogResult = DialogResult.OK
                BtnOK.SetBounds(250, Me.ClientSize.Height - 36, 75, 26)
                BtnCancel.Name = "BtnCancel"
                BtnCancel.Text = "Cancel"
                BtnCancel.DialogResult = DialogResult.Cancel
                BtnCancel.SetBounds(335, Me.ClientSize.Height - 36, 75, 26)
                Me.Controls.AddRange(New Control() {LblPrompt, TxtValue, BtnOK, BtnCancel})
                Me.AcceptButton = If(MultiLine, Nothing, BtnOK)
                Me.CancelButton = BtnCancel
            End Sub
        End Class
#End Region

    End Module

End Namespace
