' Stand-in for the maker's engine library (SoftexEngine): searching a list, and a snapshot of what a
' form's input controls hold (to tell whether the user changed anything).
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Lists and forms"
        ''' <summary>
        ''' Asks for a text and selects the next item of the list (after the selected one, wrapping
        ''' round) whose text contains it, regardless of case. Nothing changes when the user cancels
        ''' or no item matches.
        ''' </summary>
        Public Sub FindX(ByVal Lst As ListBox)
            Dim Prompt As String = If(Lang = Languages.Arabic, "بحث عن:", "Find:")
            If Not getmsg(Prompt, 0, "", "") Then Exit Sub
            Dim Txt As String = UserStr.Trim.ToLower
            If Txt.Length = 0 OrElse Lst.Items.Count = 0 Then Exit Sub
            For i As Integer = 1 To Lst.Items.Count
                Dim Index As Integer = (Lst.SelectedIndex + i) Mod Lst.Items.Count
                If Index < 0 Then Index += Lst.Items.Count
                If Lst.GetItemText(Lst.Items(Index)).ToLower.Contains(Txt) Then
                    Lst.SelectedIndex = Index
                    Exit Sub
                End If
            Next
        End Sub

        ''' <summary>
        ''' A text made of the values of every input control in Parent and all it holds (text
        ''' boxes, combo boxes, check and radio buttons, number and date pickers), each with its
        ''' name, in control order. Two snapshots differ when any of those values differs.
        ''' </summary>
        Public Function GetControlsValue(ByVal Parent As Control) As String
            Dim Sb As New Text.StringBuilder
            AppendControlsValue(Parent, Sb)
            Return Sb.ToString
        End Function

        Private Sub AppendControlsValue(ByVal Parent As Control, ByVal Sb As Text.StringBuilder)
            For Each C As Control In Parent.Controls
                If TypeOf C Is TextBoxBase OrElse TypeOf C Is ComboBox Then
                    Sb.Append(C.Name).Append("=").Append(C.Text).Append(ChrW(1))
                ElseIf TypeOf C Is CheckBox Then
                    Sb.Append(C.Name).Append("=").Append(CType(C, CheckBox).CheckState.ToString).Append(ChrW(1))
                ElseIf TypeOf C Is RadioButton Then
                    Sb.Append(C.Name).Append("=").Append(CType(C, RadioButton).Checked.ToString).Append(ChrW(1))
                ElseIf TypeOf C Is NumericUpDown Then
                    Sb.Append(C.Name).Append("=").Append(CType(C, NumericUpDown).Value.ToString).Append(ChrW(1))
                ElseIf TypeOf C Is DateTimePicker Then
                    Sb.Append(C.Name).Append("=").Append(CType(C, DateTimePicker).Value.ToString("o")).Append(ChrW(1))
                End If
                If C.HasChildren Then AppendControlsValue(C, Sb)
            Next
        End Sub
#End Region

    End Module

End Namespace
