' Stand-in for the maker's engine library (SoftexEngine): sign-in and permissions. The signed-in
' user's granted permission numbers are a plain set that the host program (an example, a test)
' fills after its own sign-in; checksec answers from it.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Permissions"
        ''' <summary>The permission numbers granted to the signed-in user. The host sets them.</summary>
        Public GrantedPermissions As New HashSet(Of Integer)

        ''' <summary>Whether the signed-in user holds permission number N.</summary>
        Public Function checksec(ByVal N As Integer) As Boolean
            Return GrantedPermissions.Contains(N)
        End Function
#End Region

    End Module

End Namespace
