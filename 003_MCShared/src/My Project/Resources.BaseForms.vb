Option Strict On
Option Explicit On

' The image the base forms' menu button shows (BlankDocBase, ChildBase), which the resources in
' Resources.Designer.vb lack: missing art, so a blank placeholder bitmap like the others.
Namespace My.Resources

    Partial Friend Module Resources

        Friend ReadOnly Property Menu_Left_Arrow() As Global.System.Drawing.Bitmap
            Get
                Return New Global.System.Drawing.Bitmap(16, 16)
            End Get
        End Property

    End Module

End Namespace
