Imports SoftexEngine
Imports Xunit

''' <summary>The connection string on the web (on the desktop it is the registered database, which every event test writes to).</summary>
<Collection("Lang")>
Public Class ConnectionTests

    <Fact>
    Public Sub On_the_web_the_session_gives_the_connection_and_events_are_kept_without_snapshots()
        Dim DB As SoftexSQLDB = NewDB()
        Dim Side As Integer = NewSide()
        ' Inside a web session the connection string comes from WebAccess.GetCnStr, not from the
        ' registered database.
        Using Web As New WebSession(DB)
            Dim Cn As String = GlobalFunctions.GetConStr()
            Assert.Equal(WebAccess.GetCnStr(), Cn)
            Dim B As New SqlClient.SqlConnectionStringBuilder(Cn)
            Assert.Equal(DB.ServerName, B.DataSource)
            Assert.Equal(DB.DatabaseName, B.InitialCatalog)
            ' The SQL login is the database name with "user" appended, and its password is the
            ' database's password.
            Assert.Equal(DB.DatabaseName & "user", B.UserID)
            Assert.Equal(DB.Password, B.Password)

            ' A table snapshot and a details pair are passed, yet the web path stores neither.
            GlobalFunctions.AddNewEvent(1, "from the web", Side, 0, New DataTable("T"), GlobalFunctions.EnumRawDataType.DataTable,
                                        New List(Of Pairs) From {New Pairs With {.KeyName = "k"}})
        End Using
        ' Read after the session is disposed, through the desktop connection.
        Dim Ev As DataRow = EventsOf(Side).Rows.Cast(Of DataRow).Single
        Assert.Equal("from the web", CStr(Ev("Description")))
        Assert.True(IsDBNull(Ev("RawData")))
        Assert.True(IsDBNull(Ev("Details")))
    End Sub

    <Fact>
    Public Sub On_the_web_a_session_without_SessionInfo_gives_no_connection()
        Using Web As New WebSession(NewDB())
            ' With SessionInfo removed, WebAccess.GetCnStr returns an empty string rather than
            ' throwing.
            Web_Session_Remove()
            Assert.Equal("", WebAccess.GetCnStr())
        End Using
    End Sub

    Private Shared Sub Web_Session_Remove()
        ' Acts on the session of the current HttpContext, which the WebSession above provides.
        System.Web.HttpContext.Current.Session.Remove("SessionInfo")
    End Sub

End Class
