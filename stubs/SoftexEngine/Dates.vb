' Stand-in for the maker's engine library (SoftexEngine): its day numbers.
' Written from the callers: getdatex(Date) gives a whole day number that they compare, subtract
' (a span in days) and store as Integer; getdate(n) turns such a number back into its Date.
Namespace SoftexEngine

    Partial Public Module Softex_Library_Variables_and_Routines

#Region "Day Numbers"
        ''' <summary>Day zero of the numbering: 1 Jan 1900, as SQL Server counts its days.</summary>
        Private ReadOnly DayZero As New Date(1900, 1, 1)

        ''' <summary>The day number of a date (its time of day is ignored).</summary>
        Public Function getdatex(ByVal DateX As Date) As Integer
            Return CInt((DateX.Date - DayZero).TotalDays)
        End Function

        ''' <summary>The date of a day number that getdatex gave.</summary>
        Public Function getdate(ByVal DayNumber As Integer) As Date
            Return DayZero.AddDays(DayNumber)
        End Function
#End Region

    End Module

End Namespace
