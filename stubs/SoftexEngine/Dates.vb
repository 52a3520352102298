' Stand-in for the maker's engine library (SoftexEngine): its whole-day date numbers.
' Only the members that the project's files call, written from those callers.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Dates"
        ''' <summary>Day 0 of the day numbers: 1 Jan 1900, as SQL Server counts days.</summary>
        Private ReadOnly DayZero As Date = #1/1/1900#

        ''' <summary>The day number of a date (whole days since 1 Jan 1900), as the tables keep dates.</summary>
        Public Function getdatex(ByVal D As Date) As Integer
            Return CInt(DateDiff(DateInterval.Day, DayZero, D.Date))
        End Function

        ''' <summary>The date of a day number that getdatex gave.</summary>
        Public Function getdate(ByVal Datex As Integer) As Date
            Return DayZero.AddDays(Datex)
        End Function
#End Region

    End Module

End Namespace
