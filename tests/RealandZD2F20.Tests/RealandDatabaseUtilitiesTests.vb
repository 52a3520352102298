Imports Xunit
Imports Realand_ZD2F20

''' <summary>The rules of RealandDatabaseUtilities that the jobs rest on, against the stand-in.</summary>
<Collection("AttendanceDb")>
Public Class RealandDatabaseUtilitiesTests

    <Fact>
    Public Sub GetAttendanceLog_TakesWholeDays_AndOnlyAutoIdentifiedRecordsWhenAsked()
        Seed(Record(1, #3/1/2024#, False), Record(1, #3/1/2024 11:59:59 PM#, True), Record(2, #3/2/2024#, True), Record(3, #2/29/2024 11:59:59 PM#, True))
        Dim DB As New RealandDatabaseUtilities(Server, DatabaseName, Login, Password)

        ' The times of day are ignored: a later time on the start day than on the end day is one whole day.
        Dim All As DataTable = DB.GetAttendanceLog(#3/1/2024 3:00:00 PM#, #3/1/2024 9:00:00 AM#, False)
        Dim Auto As DataTable = DB.GetAttendanceLog(#3/1/2024 3:00:00 PM#, #3/1/2024 9:00:00 AM#, True)

        Assert.Equal({#3/1/2024#, #3/1/2024 11:59:59 PM#}, All.Rows.Cast(Of DataRow).Select(Function(R) CDate(R("Date_"))).OrderBy(Function(D) D).ToArray())
        Assert.Equal({#3/1/2024 11:59:59 PM#}, Auto.Rows.Cast(Of DataRow).Select(Function(R) CDate(R("Date_"))).ToArray())
    End Sub

    <Fact>
    Public Sub ClearTable_IsFalse_WhenTheLogCannotBeReached()
        Seed(Record(1, #3/1/2024#))

        Assert.False(New RealandDatabaseUtilities(Server, "NoSuchDatabase", Login, Password).ClearTable())
        Assert.Equal(1, CountRecords())
    End Sub
End Class
