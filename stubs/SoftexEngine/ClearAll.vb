' Stand-in for the maker's engine library (SoftexEngine): clearing a form's input controls, and the
' flag a dialog sets when the user cancels it.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Dialogs"
        ''' <summary>True when the last dialog was closed by its cancel (exit) button.</summary>
        Public IfCancel As Boolean = False

        ''' <summary>
        ''' Empties the input controls in a control and all it holds: text boxes, combo boxes,
        ''' check boxes and radio buttons. Labels, buttons and grids keep what they show.
        ''' </summary>
        Public Sub ClearAll(ByVal Parent As Control)
            For Each C As Control In Parent.Controls
                If TypeOf C Is TextBoxBase Then
                    CType(C, TextBoxBase).Clear()
                ElseIf TypeOf C Is ComboBox Then
                    With CType(C, ComboBox)
                        .SelectedIndex = -1
                        If .DropDownStyle <> ComboBoxStyle.DropDownList Then .Text = ""
                    End With
                ElseIf TypeOf C Is CheckBox Then
                    CType(C, CheckBox).Checked = False
                ElseIf TypeOf C Is RadioButton Then
                    CType(C, RadioButton).Checked = False
                End If
                If C.HasChildren Then ClearAll(C)
            Next
        End Sub
#End Region

    End Module

End Namespace
