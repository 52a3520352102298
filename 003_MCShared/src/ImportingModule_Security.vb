Imports SoftexEngine.Softex_Library_Variables_and_Routines

''' <summary>
''' The importing module's own permissions, which Document_Security asks for the supplier's final
''' (import) purchase invoice. Like the other permission checks, each is a permission number the
''' signed-in user must hold.
''' </summary>
Module ImportingModule_Security

    ''' <summary>May the user view supplier final (import) invoices.</summary>
    Public Function SecImSupplier_Final_Invoice_ViewData() As Boolean
        Return checksec(840)
    End Function

    ''' <summary>May the user delete supplier final (import) invoices.</summary>
    Public Function SecImSupplier_Final_Invoice_DeleteItem() As Boolean
        Return checksec(841)
    End Function

End Module
