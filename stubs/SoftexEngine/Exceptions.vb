' Stand-in for the maker's engine library (SoftexEngine): the exception the business logic throws
' with a message meant for the user.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    ''' <summary>An error the code raises on purpose; ErrorMessage is the text to show.</summary>
    Public Class SoftexException
        Inherits Exception

        Public Sub New(ByVal ErrorMessage_ As String)
            MyBase.New(ErrorMessage_)
        End Sub

        ''' <summary>The text to show the user.</summary>
        Public ReadOnly Property ErrorMessage As String
            Get
                Return Me.Message
            End Get
        End Property

    End Class

End Namespace
