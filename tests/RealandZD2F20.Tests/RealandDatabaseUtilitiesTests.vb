Imports Xunit
Imports Realand_ZD2F20

''' <summary>The rule of RealandDatabaseUtilities that the clear-log job rests on, against the stand-in.</summary>
<Collection("AttendanceDb")>
Public Class RealandDatabaseUtilitiesTests

    <Fact>
    Public Sub ClearTable_IsFalse_WhenTheLogCannotBeReached()
        Seed(Record(1, #3/1/2024#))

        Assert.False(New RealandDatabaseUtilities(Server, "NoSuchDatabase", Login, Password).ClearTable())
        Assert.Equal(1, CountRecords())
    End Sub
End Class
