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
        ''' Empties the text that a control and all it holds take in: text boxes and combo boxes.
        ''' Labels, buttons, check boxes, radio buttons and grids keep what they show, so a dialog's
        ''' default choice stands.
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
                End If
                If C.HasChildren Then ClearAll(C)
            Next
        End Sub
#End Region

    End Module

End Namespace
