' Stand-in for the maker's language engine (SoftexLangEngine): its confirmation box (the rest of
' GlobalFunctions is in SoftexLangEngine.GlobalFunctions.vb).
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms
Imports SoftexEngine

Namespace SoftexLangEngine

    Partial Public Class GlobalFunctions

        ''' <summary>
        ''' Asks the user a yes/no question, right to left in Arabic; True when the answer is Yes.
        ''' Owner is the window it belongs to (Nothing: the active one).
        ''' </summary>
        Public Shared Function ShowTextConfirm(ByVal Text As String, Optional ByVal Owner As IWin32Window = Nothing) As Boolean
            Dim Options As MessageBoxOptions = If(Mirror.IsRightToLeft(Lang), MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign, CType(0, MessageBoxOptions))
            Return MessageBox.Show(Owner, Text, "", MessageBoxButtons.YesNo, MessageBoxIcon.Question, MessageBoxDefaultButton.Button1, Options) = DialogResult.Yes
        End Function

    End Class

End Namespace
