Imports System.IO
Imports System.Web
Imports System.Web.SessionState
Imports SoftexEngine

''' <summary>
''' A web request in the host's place: an HttpContext with a session holding the SessionInfo of the
''' test database, and ActionsLog switched to its web environment, until disposed.
''' </summary>
Friend Class WebSession
    Implements IDisposable

    Public Sub New(ByVal DB As SoftexSQLDB)
        Dim Ctx As New HttpContext(New HttpRequest("", "http://localhost/", ""), New HttpResponse(New StringWriter()))
        Dim Session As New HttpSessionStateContainer("test", New SessionStateItemCollection(), New HttpStaticObjectsCollection(), 10, True,
                                                     HttpCookieMode.UseCookies, SessionStateMode.InProc, False)
        SessionStateUtility.AddHttpSessionStateToContext(Ctx, Session)
        Ctx.Session("SessionInfo") = New WebAccess.SessionInfo With {.Server = DB.ServerName, .DbName = DB.DatabaseName, .DBType = WebAccess.EnumDBType.MarketControl}
        HttpContext.Current = Ctx
        ' The web login's password comes from the registered database.
        Initilization.Initialize_EventsLog(DB, 1, "web", Nothing)
        WebAccess.Working_Under_WebEnvironment = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        WebAccess.Working_Under_WebEnvironment = False
        HttpContext.Current = Nothing
    End Sub

End Class
