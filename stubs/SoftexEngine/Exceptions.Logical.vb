' Stand-in for the maker's engine library (SoftexEngine): the two exceptions the business logic
' throws to stop a job on a rule (LogicalException) or after it has already told the user why
' (SilentException), so that the caller rolls back without a second message.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    ''' <summary>A business rule stopped the job; the catcher shows its own message.</summary>
    Public Class LogicalException
        Inherits Exception

        Public Sub New()
            MyBase.New("Logical rule violated")
        End Sub
    End Class

    ''' <summary>The user was already told why the job stopped; the catcher rolls back quietly.</summary>
    Public Class SilentException
        Inherits Exception

        Public Sub New()
            MyBase.New("Operation stopped; the user was already told why")
        End Sub
    End Class

End Namespace
