' Stand-in for the maker's engine library (SoftexEngine): a counter that hands out grid column
' positions one after the other.
Namespace SoftexEngine

    ''' <summary>Each read of index gives the next position: 0, 1, 2 ...</summary>
    Partial Public Class GridStyleCounter
        Private Counter As Integer = 0

        Public ReadOnly Property index As Integer
            Get
                index = Counter
                Counter += 1
            End Get
        End Property
    End Class

End Namespace
