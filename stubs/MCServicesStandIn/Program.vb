' Stand-in for the MCServices SOAP web service, which can't be
' had. It answers the two operations that 003 calls, as the proxy (003 MCServices/Service.vb) sends
' them (SOAP 1.1, document/literal, wrapped):
'   SendInstantEmail: writes the message as an .eml file into the outbox folder.
'   GetZallevexDiffClass_WithServerSelection: the rows of a cached table that changed since the
'     caller's key (the whole table when the keys differ, nothing when they match), gzipped DataSet
'     XML, with the table's current key from the database's SyncKeys table.
' Any other operation gets a SOAP fault. Usage: MCServicesStandIn.exe [prefix [outbox folder]]
Imports System.Configuration
Imports System.Data.SqlClient
Imports System.IO
Imports System.IO.Compression
Imports System.Net
Imports System.Text
Imports System.Xml.Linq

Public Module Program

    Private ReadOnly Soap As XNamespace = "http://schemas.xmlsoap.org/soap/envelope/"
    Private ReadOnly Svc As XNamespace = "http://MCServices.softexsw.info/"

    ''' <summary>The folder the e-mails are written to.</summary>
    Private Outbox As String

    Public Function Main(ByVal Args() As String) As Integer
        Dim Prefix As String = If(Args.Length > 0, Args(0), ConfigurationManager.AppSettings("Prefix"))
        Outbox = Path.GetFullPath(If(Args.Length > 1, Args(1), ConfigurationManager.AppSettings("Outbox")))
        Using Listener As New HttpListener
            Listener.Prefixes.Add(Prefix)
            Listener.Start()
            Console.WriteLine("listening on " & Prefix)
            Do
                Dim Ctx As HttpListenerContext = Listener.GetContext()
                Threading.ThreadPool.QueueUserWorkItem(Sub() Answer(Ctx))
            Loop
        End Using
    End Function

#Region "SOAP"
    Private Sub Answer(ByVal Ctx As HttpListenerContext)
        Dim Status As Integer = 200
        Dim Reply As XElement
        Try
            Dim Request As XDocument
            Using R As New StreamReader(Ctx.Request.InputStream, Encoding.UTF8)
                Request = XDocument.Parse(R.ReadToEnd)
            End Using
            Dim Call_ As XElement = Request.Root.Element(Soap + "Body").Elements.First
            Dim Op As String = Call_.Name.LocalName
            Console.WriteLine(Op)
            Select Case Op
                Case "SendInstantEmail"
                    Reply = New XElement(Svc + "SendInstantEmailResponse",
                                         New XElement(Svc + "SendInstantEmailResult", If(SendInstantEmail(Arg(Call_, "ToEmail"), Arg(Call_, "Subject"), Arg(Call_, "Body"), Arg(Call_, "DisplayName")), "true", "false")))
                Case "GetZallevexDiffClass_WithServerSelection"
                    Dim Diff As KeyValuePair(Of Byte(), String) = GetDiff(Arg(Call_, "DBName"), Arg(Call_, "KeyName"), Arg(Call_, "KeyValue"), Arg(Call_, "ServerIP"))
                    Reply = New XElement(Svc + "GetZallevexDiffClass_WithServerSelectionResponse",
                                         New XElement(Svc + "GetZallevexDiffClass_WithServerSelectionResult",
                                                      New XElement(Svc + "Bytes", Convert.ToBase64String(Diff.Key)),
                                                      New XElement(Svc + "NewKeyValue", Diff.Value)))
                Case Else
                    Throw New NotSupportedException("The MCServices stand-in does not answer " & Op)
            End Select
        Catch ex As Exception
            Console.WriteLine(ex.ToString)
            Status = 500
            Reply = New XElement(Soap + "Fault",
                                 New XElement("faultcode", "soap:Server"),
                                 New XElement("faultstring", ex.Message))
        End Try
        Dim Envelope As New XDocument(New XElement(Soap + "Envelope", New XAttribute(XNamespace.Xmlns + "soap", Soap.NamespaceName), New XElement(Soap + "Body", Reply)))
        Dim Bytes As Byte() = Encoding.UTF8.GetBytes(Envelope.Declaration?.ToString & Envelope.ToString(SaveOptions.DisableFormatting))
        Ctx.Response.StatusCode = Status
        Ctx.Response.ContentType = "text/xml; charset=utf-8"
        Ctx.Response.ContentLength64 = Bytes.Length
        Ctx.Response.OutputStream.Write(Bytes, 0, Bytes.Length)
        Ctx.Response.Close()
    End Sub

    Private Function Arg(ByVal Call_ As XElement, ByVal Name As String) As String
        Dim E As XElement = Call_.Elements.FirstOrDefault(Function(x) x.Name.LocalName = Name)
        Return If(E Is Nothing, "", E.Value)
    End Function
#End Region

#Region "Operations"
    ''' <summary>Writes the message into the outbox folder; False when the address is not one.</summary>
    Private Function SendInstantEmail(ByVal ToEmail As String, ByVal Subject As String, ByVal Body As String, ByVal DisplayName As String) As Boolean
        Dim ToAddress As Mail.MailAddress
        Try
            ToAddress = New Mail.MailAddress(ToEmail, DisplayName)
        Catch ex As FormatException
            Return False
        End Try
        Directory.CreateDirectory(Outbox)
        Dim Eml As New StringBuilder
        Eml.Append("From: ").Append(ConfigurationManager.AppSettings("MailFrom")).Append(vbCrLf)
        Eml.Append("To: ").Append(ToAddress.ToString).Append(vbCrLf)
        Eml.Append("Subject: ").Append(Subject).Append(vbCrLf)
        Eml.Append("Date: ").Append(Now.ToUniversalTime.ToString("r")).Append(vbCrLf)
        Eml.Append("Content-Type: text/html; charset=utf-8").Append(vbCrLf).Append(vbCrLf)
        Eml.Append(Body)
        File.WriteAllText(Path.Combine(Outbox, Now.ToString("yyyyMMddHHmmssfff") & "-" & Guid.NewGuid.ToString("N") & ".eml"), Eml.ToString, New UTF8Encoding(False))
        Return True
    End Function

    ''' <summary>
    ''' The table KeyName's rows as gzipped DataSet XML and the table's current key: all rows
    ''' when the caller's key is empty or not the current one, an empty DataSet when it is.
    ''' </summary>
    Private Function GetDiff(ByVal DBName As String, ByVal KeyName As String, ByVal KeyValue As String, ByVal ServerIP As String) As KeyValuePair(Of Byte(), String)
        Dim Cn As New SqlConnectionStringBuilder
        Cn.DataSource = If(ServerIP.Trim.Length > 0, ServerIP, ConfigurationManager.AppSettings("SqlServer"))
        Cn.InitialCatalog = DBName
        Cn.UserID = ConfigurationManager.AppSettings("Login")
        Cn.Password = ConfigurationManager.AppSettings("Password")
        Dim Ds As New DataSet
        Dim CurrentKey As String = ""
        Using Conn As New SqlConnection(Cn.ConnectionString)
            Conn.Open()
            Using Cmd As New SqlCommand("select KeyValue from SyncKeys where TableName=@tablename", Conn)
                Cmd.Parameters.AddWithValue("@tablename", KeyName)
                Dim K As Object = Cmd.ExecuteScalar
                If K IsNot Nothing AndAlso Not IsDBNull(K) Then CurrentKey = CStr(K)
            End Using
            If KeyValue.Length = 0 OrElse KeyValue <> CurrentKey Then
                Dim Tbl As New DataTable(KeyName)
                Using Da As New SqlDataAdapter("select * from [" & KeyName.Replace("]", "]]") & "]", Conn)
                    Da.Fill(Tbl)
                End Using
                Ds.Tables.Add(Tbl)
            End If
        End Using
        Using Ms As New MemoryStream
            Using Gz As New GZipStream(Ms, CompressionMode.Compress, True)
                Ds.WriteXml(Gz, XmlWriteMode.WriteSchema)
            End Using
            Return New KeyValuePair(Of Byte(), String)(Ms.ToArray, CurrentKey)
        End Using
    End Function
#End Region

End Module
