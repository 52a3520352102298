' Stand-in for the maker's engine library (SoftexEngine): looking several values of one row up in a
' cached table by a key column (FastCache attaches item and client names with it).
Namespace SoftexEngine

    Partial Public Module Data_Handling_Modules

#Region "Lookups"
        ''' <summary>
        ''' The values of the columns Cols, in that order, from the first row of Tbl whose KeyColName
        ''' equals Serial; an empty list when no row has it.
        ''' </summary>
        Public Function GetDataBySerial(ByVal Serial As Object, ByVal Tbl As DataTable, ByVal Cols As List(Of String), ByVal KeyColName As String) As ArrayList
            Dim Result As New ArrayList
            If Not IsNothing(Tbl) AndAlso Not IsNothing(Serial) AndAlso Not IsDBNull(Serial) Then
                For Each Row As DataRow In Tbl.Rows
                    If Not IsDBNull(Row(KeyColName)) AndAlso CStr(Row(KeyColName)) = CStr(Serial) Then
                        For Each Col As String In Cols
                            Result.Add(Row(Col))
                        Next
                        Exit For
                    End If
                Next
            End If
            Return Result
        End Function
#End Region

    End Module

End Namespace
