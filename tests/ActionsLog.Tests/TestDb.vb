Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports SoftexEngine

''' <summary>
''' What the tests do in the host's place: the database on the SQL Server stand-in (from
''' App.config), side codes no other test uses, and reading back what the library wrote.
''' </summary>
Friend Module TestDb

    ''' <summary>The database as a host sets it up, from the test settings.</summary>
    Friend Function NewDB() As SoftexSQLDB
        Dim DB As New SoftexSQLDB()
        With DB
            .ServerName = Setting("SqlServer")
            .DatabaseName = Setting("Database")
            .Login = Setting("Login")
            .Password = Setting("Password")
        End With
        Return DB
    End Function

    ''' <summary>
    ''' A test setting from this assembly's own config file (App.config), which the test host may not
    ''' load as the process's configuration.
    ''' </summary>
    Private Function Setting(ByVal Key As String) As String
        Return ConfigurationManager.OpenExeConfiguration(GetType(TestDb).Assembly.Location).AppSettings.Settings(Key).Value
    End Function

    Friend Function ConStr() As String
        Return NewDB().ExposeDbCnString(1234)
    End Function

    Private ReadOnly Rnd As New Random()

    ''' <summary>A side code of its own for each test, so tests never see each other's events.</summary>
    Friend Function NewSide() As Integer
        SyncLock Rnd
            Return Rnd.Next(1000000, 2000000000)
        End SyncLock
    End Function

    ''' <summary>The events recorded for a side code, oldest first.</summary>
    Friend Function EventsOf(ByVal SideCode As Integer) As DataTable
        Return Query("select * from EventsLog where sidecode=@s order by Serial", New SqlParameter("@s", SideCode))
    End Function

    Friend Function Query(ByVal Sql As String, ByVal ParamArray Params() As SqlParameter) As DataTable
        Dim Tbl As New DataTable
        Using Conn As New SqlConnection(ConStr())
            Using Cmd As New SqlCommand(Sql, Conn)
                Cmd.Parameters.AddRange(Params)
                Using Da As New SqlDataAdapter(Cmd)
                    Da.Fill(Tbl)
                End Using
            End Using
        End Using
        Return Tbl
    End Function

    ''' <summary>Reads back bytes that the engine's SerializeClass wrote.</summary>
    Friend Function Deserialize(ByVal Bytes As Object) As Object
        Using S As New Softex_Library_Variables_and_Routines.SerializeClass
            Using M As New MemoryStream(CType(Bytes, Byte()))
                Return S.deserializeFunction(M)
            End Using
        End Using
    End Function

    ''' <summary>A users table as hosts pass it to FrmSecurityLogs (serial, name).</summary>
    Friend Function UsersTable(ByVal ParamArray Users() As Object) As DataTable
        Dim Tbl As New DataTable("Users")
        Tbl.Columns.Add("serial", GetType(Integer))
        Tbl.Columns.Add("name", GetType(String))
        For i As Integer = 0 To Users.Length - 1 Step 2
            Tbl.Rows.Add(Users(i), Users(i + 1))
        Next
        Return Tbl
    End Function

End Module
