' Stand-in for the maker's engine library (SoftexEngine): looking a name up in a cached table by
' its serial, the two-argument form the callers use when they want the row's "name".
Namespace SoftexEngine

    Partial Public Module Data_Handling_Modules

#Region "Lookups"
        ''' <summary>
        ''' The "name" of the first row of Tbl whose "serial" equals Serial, or an empty string when
        ''' no row has it.
        ''' </summary>
        Public Function GetDataBySerial(ByVal Serial As Object, ByVal Tbl As DataTable) As Object
            Return GetDataBySerial(Serial, Tbl, "name")
        End Function
#End Region

    End Module

End Namespace
