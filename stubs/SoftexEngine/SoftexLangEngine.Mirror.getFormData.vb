' Stand-in for the maker's language engine (SoftexLangEngine): Mirror.getFormData, the call the base
' dialogs (ElvaTra.Addbase, MC_Shared.ChildBase) make to put the form's built texts on it and mirror
' its layout for the current language, the same work as MirrorText.
' Only the members that the project's files call, written from those callers.
Imports System.Windows.Forms

Namespace SoftexLangEngine

    Partial Public Class Mirror

        ''' <summary>Puts the form's built texts and tool tips on it and mirrors it as MirrorText does.</summary>
        Public Sub getFormData(ByVal Frm As Control, Optional ByVal Tip As ToolTip = Nothing, Optional ByVal Arg3 As Object = Nothing, Optional ByVal Arg4 As Object = Nothing)
            MirrorText(Frm, Tip, Nothing, Nothing, Nothing)
        End Sub

    End Class

End Namespace
