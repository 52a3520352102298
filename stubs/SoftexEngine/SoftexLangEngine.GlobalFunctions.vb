' Stand-in for the maker's language engine (SoftexLangEngine): its message box and image flip.
' Only the members that the project's files call, written from those callers.
Imports System.Drawing
Imports System.Windows.Forms
Imports SoftexEngine

Namespace SoftexLangEngine

    Partial Public Class GlobalFunctions

        ''' <summary>
        ''' Shows a text to the user in a message box, right to left in Arabic. Warning and IsError
        ''' choose the icon; Owner is the window it belongs to (Nothing: the active one).
        ''' </summary>
        Public Shared Sub ShowTextMsg(ByVal Text As String, Optional ByVal Warning As Boolean = False, Optional ByVal IsError As Boolean = False, Optional ByVal Owner As IWin32Window = Nothing)
            Dim Icon As MessageBoxIcon = If(IsError, MessageBoxIcon.Error, If(Warning, MessageBoxIcon.Warning, MessageBoxIcon.Information))
            Dim Options As MessageBoxOptions = If(Mirror.IsRightToLeft(Lang), MessageBoxOptions.RtlReading Or MessageBoxOptions.RightAlign, CType(0, MessageBoxOptions))
            MessageBox.Show(Owner, Text, "", MessageBoxButtons.OK, Icon, MessageBoxDefaultButton.Button1, Options)
        End Sub

        ''' <summary>
        ''' Flips a control's image left to right when the current language reads the other way than
        ''' DesignLanguage, the one the image was drawn for (as Mirror does with the layout).
        ''' </summary>
        Public Shared Sub flipImage(ByVal Ctl As Control, ByVal DesignLanguage As Languages)
            If Mirror.IsRightToLeft(Lang) = Mirror.IsRightToLeft(DesignLanguage) Then Exit Sub
            Dim Prop As Reflection.PropertyInfo = Ctl.GetType.GetProperty("Image", GetType(Image))
            If Prop Is Nothing Then Exit Sub
            Dim Img As Image = CType(Prop.GetValue(Ctl, Nothing), Image)
            If Img Is Nothing Then Exit Sub
            Dim Flipped As New Bitmap(Img)
            Flipped.RotateFlip(RotateFlipType.RotateNoneFlipX)
            Prop.SetValue(Ctl, Flipped, Nothing)
        End Sub

    End Class

End Namespace
