' Stand-in for the maker's engine library (SoftexEngine): looking a value up in a cached table by
' its serial.
Namespace SoftexEngine

    Partial Public Module Data_Handling_Modules

#Region "Lookups"
        ''' <summary>
        ''' The value of column ColName in the first row of Tbl whose "serial" equals Serial, or an
        ''' empty string when no row has it.
        ''' </summary>
        Public Function GetDataBySerial(ByVal Serial As Object, ByVal Tbl As DataTable, ByVal ColName As String) As Object
            If Not IsNothing(Tbl) AndAlso Not IsNothing(Serial) AndAlso Not IsDBNull(Serial) Then
                For Each Row As DataRow In Tbl.Rows
                    If Not IsDBNull(Row("serial")) AndAlso CLng(Row("serial")) = CLng(Serial) Then Return Row(ColName)
                Next
            End If
            Return ""
        End Function
#End Region

    End Module

End Namespace
