''' <summary>
''' Holds small filter and result objects, plus factory functions that build them in one call.
''' GetDateFilterObj, GetRangeObj and GetCoinFilterObj each create an instance with its
''' parameterless constructor and then copy the arguments into its public fields. Each filter object
''' carries an Enabled flag next to its bounds or value, and its parameterless constructor leaves
''' Enabled False. ObjAddNewResult has no constructor logic, so it starts as a failure with an empty
''' error string until code sets its fields.
''' </summary>
Public Module DataStructures

    Function GetDateFilterObj(ByVal Enabled_ As Boolean, ByVal FromDate_ As Integer, ByVal ToDate_ As Integer) As ObjDateFilter
        Dim Res As New ObjDateFilter
        With Res
            .Enabled = Enabled_
            .FromDate = FromDate_
            .ToDate = ToDate_
        End With
        Return Res
    End Function
    ''' <summary>
    ''' The Integer arguments widen into the Decimal fields, so fractional bounds cannot be passed
    ''' through this factory or through the matching constructor.
    ''' </summary>
    Function GetRangeObj(ByVal Enabled_ As Boolean, ByVal FromDate_ As Integer, ByVal ToDate_ As Integer) As ObjRangeFilter
        Dim Res As New ObjRangeFilter
        With Res
            .Enabled = Enabled_
            .FromValue = FromDate_
            .ToValue = ToDate_
        End With
        Return Res
    End Function
    Function GetCoinFilterObj(ByVal Enabled_ As Boolean, ByVal Coin_ As Integer) As ObjCoinFilter
        Dim Res As New ObjCoinFilter
        Res.Enabled = Enabled_
        Res.Coin = Coin_
        Return Res
    End Function
    Public Class ObjDateFilter
        Public Enabled As Boolean = False
        Public FromDate As Integer
        Public ToDate As Integer
        Public Sub New(ByVal Enabled_ As Boolean, ByVal FromDate_ As Integer, ByVal ToDate_ As Integer)
            Enabled = Enabled_
            Me.FromDate = FromDate_
            Me.ToDate = ToDate_
        End Sub
        Sub New()
            Me.Enabled = False

        End Sub

    End Class
    Public Class ObjRangeFilter
        Public Enabled As Boolean = False
        Public FromValue As Decimal
        Public ToValue As Decimal
        Sub New()
            Me.Enabled = False
        End Sub
        Public Sub New(ByVal Enabled_ As Boolean, ByVal FromValue_ As Integer, ByVal toValue_ As Integer)
            Enabled = Enabled_
            Me.FromValue = FromValue_
            Me.ToValue = toValue_
        End Sub
    End Class

    ''' <summary>
    ''' Enabled gets the Boolean default False, as in the other filters.
    ''' </summary>
    Public Class ObjCoinFilter
        Public Enabled As Boolean
        Public Coin As Integer
        Sub New()

        End Sub
    End Class
    Public Class ObjAddNewResult
        Public Success As Boolean = False
        Public ErrorString As String = ""
        Public NewID As Integer
        Public Exception_Obj As Exception
    End Class

End Module
