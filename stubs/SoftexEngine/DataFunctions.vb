' Stand-in for the maker's engine library (SoftexEngine): small table and list helpers, and the day
' numbers of a month's first and last days.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Tables and lists"
        ''' <summary>The distinct values of one column of a table, as a one-column table.</summary>
        Public Function GetUniqueTable(ByVal Tbl As DataTable, ByVal ColName As String) As DataTable
            Return New DataView(Tbl).ToTable(True, ColName)
        End Function

        ''' <summary>Numbers as the text of an SQL "in" list: {1, 5, 7} gives "1,5,7".</summary>
        Public Function GetListOfIntegersForSQL(ByVal Numbers As IEnumerable) As String
            Dim Parts As New List(Of String)
            For Each N As Object In Numbers
                Parts.Add(CLng(N).ToString(Globalization.CultureInfo.InvariantCulture))
            Next
            Return String.Join(",", Parts)
        End Function
#End Region

#Region "Months"
        ''' <summary>The day number (as getdatex gives) of the first day of a month.</summary>
        Public Function GetFirstDay(ByVal Month As Integer, ByVal Year As Integer) As Integer
            Return getdatex(New Date(Year, Month, 1))
        End Function

        ''' <summary>The day number (as getdatex gives) of the last day of a month.</summary>
        Public Function GetLastDay(ByVal Month As Integer, ByVal Year As Integer) As Integer
            Return getdatex(New Date(Year, Month, Date.DaysInMonth(Year, Month)))
        End Function
#End Region

    End Module

End Namespace
