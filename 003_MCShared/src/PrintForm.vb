''' <summary>
''' Serializable holder for a top image and top and bottom text.
''' </summary>
<Serializable()> Public Class PrintForm
    Public TopImage As Image
    Public TopText As String
    Public BottomText As String
End Class
