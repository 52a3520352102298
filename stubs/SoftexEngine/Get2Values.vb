' Stand-in for the maker's engine library (SoftexEngine): the dialogs that ask for a range, two
' numbers (Get2No) or two dates (Get2Date), and leave it in Startx and Endx.
' Only the members that the project's files call, written from those callers.
Imports System.Drawing
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Range dialogs"
        ''' <summary>
        ''' Asks for a range of two whole numbers (From, To), starting from From_/To_. True when the
        ''' user presses OK; the range is then in Startx and Endx.
        ''' </summary>
        Public Function Get2No(ByVal Prompt As String, ByVal From_ As Integer, ByVal To_ As Integer) As Boolean
            Using F As New FrmGet2Values(Prompt, False)
                F.TxtFrom.Value = From_
                F.TxtTo.Value = To_
                If F.ShowDialog() = DialogResult.OK Then
                    Startx = CInt(F.TxtFrom.Value)
                    Endx = CInt(F.TxtTo.Value)
                    Return True
                End If
                Return False
            End Using
        End Function

        ''' <summary>
        ''' Asks for a range of two dates, both starting at today (the From date at the first of the
        ''' month when StartAtMonthBegin). True when the user presses OK; the range is then in Startx
        ''' and Endx as day numbers (getdatex).
        ''' </summary>
        Public Function Get2Date(Optional ByVal StartAtMonthBegin As Boolean = False) As Boolean
            Using F As New FrmGet2Values("", True)
                If StartAtMonthBegin Then F.DtFrom.Value = New Date(Today.Year, Today.Month, 1)
                If F.ShowDialog() = DialogResult.OK Then
                    Startx = getdatex(F.DtFrom.Value)
                    Endx = getdatex(F.DtTo.Value)
                    Return True
                End If
                Return False
            End Using
        End Function

        ''' <summary>The range dialog: From and To (numbers or dates), OK and Cancel.</summary>
        Public Class FrmGet2Values
            Inherits Form

            Public ReadOnly TxtFrom As New NumericUpDown
            Public ReadOnly TxtTo As New NumericUpDown
            Public ReadOnly DtFrom As New DateTimePicker
            Public ReadOnly DtTo As New DateTimePicker
            Private ReadOnly LblPrompt As New Label
            Private ReadOnly LblFrom As New Label
            Private ReadOnly LblTo As New Label
            Private ReadOnly BtnOK As New Button
            Private ReadOnly BtnCancel As New Button

            Public Sub New(ByVal Prompt As String, ByVal Dates As Boolean)
                Me.Name = "FrmGet2Values"
                Me.Text = Prompt
                Me.FormBorderStyle = FormBorderStyle.FixedDialog
                Me.StartPosition = FormStartPosition.CenterParent
                Me.MinimizeBox = False
                Me.MaximizeBox = False
                Me.ClientSize = New Size(320, 130)
                If Lang = Languages.Arabic Then Me.RightToLeft = RightToLeft.Yes
                LblPrompt.Text = Prompt
                LblPrompt.SetBounds(10, 8, 300, 20)
                LblFrom.Text = If(Lang = Languages.Arabic, "من", "From")
                LblFrom.SetBounds(10, 36, 60, 22)
                LblTo.Text = If(Lang = Languages.Arabic, "إلى", "To")
                LblTo.SetBounds(10, 64, 60, 22)
                For Each N As NumericUpDown In {TxtFrom, TxtTo}
                    N.Minimum = Integer.MinValue
                    N.Maximum = Integer.MaxValue
                    N.Visible = Not Dates
                Next
                For Each D As DateTimePicker In {DtFrom, DtTo}
                    D.Format = DateTimePickerFormat.Short
                    D.Value = Today
                    D.Visible = Dates
                Next
                TxtFrom.Name = "TxtFrom" : TxtTo.Name = "TxtTo" : DtFrom.Name = "DtFrom" : DtTo.Name = "DtTo"
                TxtFrom.SetBounds(80, 36, 230, 22) : DtFrom.SetBounds(80, 36, 230, 22)
                TxtTo.SetBounds(80, 64, 230, 22) : DtTo.SetBounds(80, 64, 230, 22)
                BtnOK.Name = "BtnOK"
                BtnOK.Text = "OK"
                BtnOK.DialogResult = DialogResult.OK
                BtnOK.SetBounds(150, 96, 75, 26)
                BtnCancel.Name = "BtnCancel"
                BtnCancel.Text = "Cancel"
                BtnCancel.DialogResult = DialogResult.Cancel
                BtnCancel.SetBounds(235, 96, 75, 26)
                Me.Controls.AddRange(New Control() {LblPrompt, LblFrom, LblTo, TxtFrom, TxtTo, DtFrom, DtTo, BtnOK, BtnCancel})
                Me.AcceptButton = BtnOK
                Me.CancelButton = BtnCancel
            End Sub
        End Class
#End Region

    End Module

End Namespace
