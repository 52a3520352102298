''' <summary>
''' The time clock's attendance database (db/Attendance.sql): reads its attendance log for the
''' sheet and empties it. Every job of FrmMain goes through this class.
''' </summary>
Public Class RealandDatabaseUtilities
    Private ConnectionString As String = ""

    ''' <summary>
    ''' The SQL Server connection that FrmMain's connection panel describes: SQL authentication
    ''' with the login and password when a login is given (SQL Authentication checked), Windows
    ''' authentication otherwise (unchecking it empties both boxes).
    ''' </summary>
    Public Sub New(ByVal ServerName As String, ByVal DatabaseName As String, ByVal Login As String, ByVal Password As String)
        Dim Builder As New SqlConnectionStringBuilder
        Builder.DataSource = ServerName
        Builder.InitialCatalog = DatabaseName
        If Login = "" Then
            Builder.IntegratedSecurity = True
        Else
            Builder.UserID = Login
            Builder.Password = Password
        End If
        ConnectionString = Builder.ConnectionString
    End Sub

#Region " Attendance Log"
    ''' <summary>
    ''' The attendance records from the start of FromDate to the end of ToDate (the times of day
    ''' are ignored, so a single day is a valid range). With AutoIdentification only the records
    ''' that the clock identified by itself, in the log's order (the sheet sorts them). Columns:
    ''' Count_ (1, 2, ... in worker then date order),
    ''' WorkerCode_, VerifyMode_, InOutMode_, Date_ (the record's date and time, the sort key),
    ''' and DateX_Str, TimeX_Str (its date and its time as text).
    ''' </summary>
    Public Function GetAttendanceLog(ByVal FromDate As Date, ByVal ToDate As Date, ByVal AutoIdentification As Boolean) As DataTable
        Dim Tbl As New DataTable
        Try
            Using Con As New SqlConnection(ConnectionString)
                Using Cmd As New SqlCommand("select row_number() over (order by WorkerCode, LogDate) as Count_, WorkerCode as WorkerCode_, VerifyMode as VerifyMode_, InOutMode as InOutMode_, LogDate as Date_ " & _
                                            "from AttendanceLog where LogDate >= @FromDate and LogDate < @ToDate and (@AutoIdentification = 0 or AutoIdentified = 1)", Con)
                    With Cmd.Parameters
                        .Add("@FromDate", SqlDbType.DateTime).Value = FromDate.Date
                        .Add("@ToDate", SqlDbType.DateTime).Value = ToDate.Date.AddDays(1)
                        .Add("@AutoIdentification", SqlDbType.Bit).Value = AutoIdentification
                    End With
                    Using DA As New SqlDataAdapter(Cmd)
                        DA.Fill(Tbl)
                    End Using
                End Using
            End Using

            Tbl.Columns.Add("DateX_Str", GetType(String))
            Tbl.Columns.Add("TimeX_Str", GetType(String))
            For Each R As DataRow In Tbl.Rows
                R("DateX_Str") = CDate(R("Date_")).ToShortDateString
                R("TimeX_Str") = CDate(R("Date_")).ToLongTimeString
            Next
            Return Tbl
        Catch ex As Exception
            LogError(ex.ToString & " :: @RealandDatabaseUtilities.GetAttendanceLog")
            Throw
        End Try
    End Function

    ''' <summary>Empties the attendance log. False when it could not.</summary>
    Public Function ClearTable() As Boolean
        Try
            Using Con As New SqlConnection(ConnectionString)
                Using Cmd As New SqlCommand("delete from AttendanceLog", Con)
                    Con.Open()
                    Cmd.ExecuteNonQuery()
                End Using
            End Using
            Return True
        Catch ex As Exception
            LogError(ex.ToString & " :: @RealandDatabaseUtilities.ClearTable")
            Return False
        End Try
    End Function
#End Region
End Class
