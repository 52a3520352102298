Imports System.Configuration
Imports System.Data.SqlClient

''' <summary>
''' The attendance database in the SQL Server stand-in (App.config "SqlServer"), loaded with
''' 001_RealandZD2F20/db/Attendance.sql: puts known records into its log for a test.
''' </summary>
Public Module AttendanceDb
    Public Const DatabaseName As String = "Attendance"
    Public Const Login As String = "sa"
    Public Const Password As String = "StandIn#1"

    Public ReadOnly Property Server As String
        Get
            Return ConfigurationManager.AppSettings("SqlServer")
        End Get
    End Property

    ''' <summary>Without pooling: the stand-in opens no second session on a database while another one is open.</summary>
    Public Function ConnectionString() As String
        Return New SqlConnectionStringBuilder With {.DataSource = Server, .InitialCatalog = DatabaseName, .UserID = Login, .Password = Password, .Pooling = False}.ConnectionString
    End Function

    ''' <summary>Empties the log and puts in the given records (worker, date and time, auto identified).</summary>
    Public Sub Seed(ParamArray Records() As Tuple(Of Integer, Date, Boolean))
        Using Con As New SqlConnection(ConnectionString())
            Con.Open()
            Using Cmd As New SqlCommand("delete from AttendanceLog", Con)
                Cmd.ExecuteNonQuery()
            End Using
            For Each R In Records
                Using Cmd As New SqlCommand("insert into AttendanceLog (WorkerCode, VerifyMode, InOutMode, LogDate, AutoIdentified) values (@WorkerCode, 1, 0, @LogDate, @AutoIdentified)", Con)
                    Cmd.Parameters.Add("@WorkerCode", SqlDbType.Int).Value = R.Item1
                    Cmd.Parameters.Add("@LogDate", SqlDbType.DateTime).Value = R.Item2
                    Cmd.Parameters.Add("@AutoIdentified", SqlDbType.Bit).Value = R.Item3
                    Cmd.ExecuteNonQuery()
                End Using
            Next
        End Using
    End Sub

    Public Function Record(ByVal Worker As Integer, ByVal LogDate As Date, Optional ByVal AutoIdentified As Boolean = False) As Tuple(Of Integer, Date, Boolean)
        Return Tuple.Create(Worker, LogDate, AutoIdentified)
    End Function

    Public Function CountRecords() As Integer
        Using Con As New SqlConnection(ConnectionString())
            Con.Open()
            Using Cmd As New SqlCommand("select count(*) from AttendanceLog", Con)
                Return CInt(Cmd.ExecuteScalar())
            End Using
        End Using
    End Function
End Module
