Imports System.Configuration
Imports MC_Shared
Imports SoftexEngine
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports Telerik.Reporting
Imports Xunit

''' <summary>
''' What the report tests do in the MC program's place: the session (the MC database on the SQL
''' Server stand-in, from App.config; the setup keys loaded from it), the setup keys a report
''' reads, the pictures of genericpics, and a report shown through the engine's ShowTelerikReport
''' and read back from its viewer.
''' </summary>
Friend Module ReportSession

    ''' <summary>The host's session: the database from App.config, then the setup keys from it.</summary>
    Friend Sub StartReportSession()
        Dim S As KeyValueConfigurationCollection = ConfigurationManager.OpenExeConfiguration(GetType(ReportSession).Assembly.Location).AppSettings.Settings
        StartupRoutines.DB = New SoftexSQLDB() With {.ServerName = S("SqlServer").Value, .DatabaseName = S("Database").Value, .Login = S("Login").Value, .Password = S("Password").Value}
        WebAccess.Working_Under_WebEnvironment = False
        Lang = Languages.Arabic
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
        Assert.True(SoftexSetupCode.IsSoftexSetupDataTableLoaded)
    End Sub

    ''' <summary>Sets the setup keys (name, value) on the server, removes those given as Nothing, and reloads them as the host does.</summary>
    Friend Sub SetReportKeys(ByVal ParamArray NamesAndValues() As String)
        For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
            If NamesAndValues(i + 1) Is Nothing Then
                SoftexSetupCode.DeleteSoftexSetup(NamesAndValues(i))
            Else
                SoftexSetupCode.UpdateSoftexKey(NamesAndValues(i), NamesAndValues(i + 1))
            End If
        Next
        OfflineStorageModule.LoadSoftexSetupDataToMCShared("")
    End Sub

    ''' <summary>Puts one row of a document's data in a table (Name, Value, Name, Value ...); gives back its serial.</summary>
    Friend Function ReportRow(ByVal Table As String, ByVal ParamArray NamesAndValues() As Object) As Integer
        Dim Names As New List(Of String)
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using Cmd As New SqlClient.SqlCommand("", Cn)
                For i As Integer = 0 To NamesAndValues.Length - 1 Step 2
                    Names.Add(CStr(NamesAndValues(i)))
                    Cmd.Parameters.AddWithValue("@" & CStr(NamesAndValues(i)), NamesAndValues(i + 1))
                Next
                Cmd.CommandText = "insert into [" & Table & "] ([" & String.Join("],[", Names) & "]) values (@" & String.Join(",@", Names) & "); select @@identity"
                Cn.Open()
                Return CInt(Cmd.ExecuteScalar)
            End Using
        End Using
    End Function

    ''' <summary>A picture of the given height as PNG bytes, as genericpics keeps it.</summary>
    Friend Function ReportPictureBytes(ByVal Width As Integer, ByVal Height As Integer) As Byte()
        Using B As New Bitmap(Width, Height)
            Using Ms As New IO.MemoryStream
                B.Save(Ms, Imaging.ImageFormat.Png)
                Return Ms.ToArray
            End Using
        End Using
    End Function

    ''' <summary>Puts the only picture of a type and side into genericpics (Nothing clears them).</summary>
    Friend Sub SetReportPicture(ByVal PicType As SystemEnums.EnumGenericPicType, ByVal SideCode As Integer, ByVal Pic() As Byte)
        Using GP As New GenericPic
            If Pic Is Nothing Then
                Assert.True(GP.Delete(PicType, SideCode))
            Else
                Assert.True(GP.AddNew(Pic, PicType, SideCode, True))
            End If
        End Using
        ClearReportPictureCache()
    End Sub

    ''' <summary>
    ''' Removes the pictures the reports cached in temp\docs under the program's folder (under a
    ''' test, the test host's), so each test starts as a machine that printed none, and none stay.
    ''' </summary>
    Friend Sub ClearReportPictureCache()
        ' With MONO_IOMAP the backslash path is a real temp/docs folder; without it, files named with backslashes.
        Dim Prefix As String = Application.StartupPath & "\temp\docs\"
        Dim Folder As String = IO.Path.Combine(Application.StartupPath, "temp", "docs")
        If IO.Directory.Exists(Folder) Then
            For Each F As String In IO.Directory.GetFiles(Folder)
                IO.File.Delete(F)
            Next
        End If
        For Each F As String In IO.Directory.GetFiles(Application.StartupPath)
            If F.StartsWith(Prefix) Then IO.File.Delete(F)
        Next
    End Sub

    ''' <summary>Shows the report through ShowTelerikReport and gives back the viewer it opened (the caller closes it).</summary>
    Friend Function ShownReport(ByVal Rep As Report, ByVal Title As String) As FrmTelerikReportViewer
        For Each Old As FrmTelerikReportViewer In Application.OpenForms.OfType(Of FrmTelerikReportViewer)().ToList
            Old.Close()
        Next
        ShowTelerikReport(Rep, Title)
        Return Application.OpenForms.OfType(Of FrmTelerikReportViewer)().Single
    End Function

    ''' <summary>The grid of the report's rows, as the viewer shows it.</summary>
    Friend Function ReportGrid(ByVal V As FrmTelerikReportViewer) As DataGridView
        Return V.Controls.OfType(Of DataGridView).Single(Function(G) G.Dock = DockStyle.Fill)
    End Function

    ''' <summary>The texts of one column of the shown rows, by its header.</summary>
    Friend Function ReportColumnTexts(ByVal V As FrmTelerikReportViewer, ByVal Header As String) As String()
        Dim C As DataGridViewColumn = ReportGrid(V).Columns.Cast(Of DataGridViewColumn).Single(Function(x) x.HeaderText = Header)
        Return ReportGrid(V).Rows.Cast(Of DataGridViewRow).Select(Function(R) Convert.ToString(R.Cells(C.Index).Value)).ToArray
    End Function

    ''' <summary>The headers of the shown columns, left to right.</summary>
    Friend Function ReportColumnHeaders(ByVal V As FrmTelerikReportViewer) As String()
        Return ReportGrid(V).Columns.Cast(Of DataGridViewColumn).Select(Function(x) x.HeaderText).ToArray
    End Function

    ''' <summary>The picture the viewer shows for the report's picture box of that name; Nothing when none is shown.</summary>
    Friend Function ReportPicture(ByVal V As FrmTelerikReportViewer, ByVal Name As String) As Image
        Dim Found() As Control = V.Controls.Find(Name, True)
        Return If(Found.Length = 0, Nothing, CType(Found(0), System.Windows.Forms.PictureBox).Image)
    End Function

    ''' <summary>An item of the report by its name, through its sections and panels.</summary>
    Friend Function ReportItem(Of T As ReportItemBase)(ByVal Owner As ReportItemBase, ByVal Name As String) As T
        For Each I As ReportItemBase In Owner.Items
            If I.Name = Name Then Return CType(I, T)
            Dim Inner As T = ReportItem(Of T)(I, Name)
            If Inner IsNot Nothing Then Return Inner
        Next
        Return Nothing
    End Function

    ''' <summary>A document's lines as the invoices print them: code, partno, name, unit, qty, price, salestaxes (%), remarks.</summary>
    Friend Function ReportLines(ByVal ParamArray Rows()() As Object) As DataTable
        Dim T As New DataTable("lines")
        T.Columns.Add("serial", GetType(Integer))
        T.Columns.Add("code", GetType(Integer))
        T.Columns.Add("partno", GetType(String))
        T.Columns.Add("name", GetType(String))
        T.Columns.Add("itemname", GetType(String))
        T.Columns.Add("unit", GetType(String))
        T.Columns.Add("qty", GetType(Decimal))
        T.Columns.Add("price", GetType(Decimal))
        T.Columns.Add("salestaxes", GetType(Decimal))
        T.Columns.Add("remarks", GetType(String))
        For Each R As Object() In Rows
            T.Rows.Add(T.Rows.Count + 1, R(0), R(1), R(2), R(2), R(3), R(4), R(5), R(6), R(7))
        Next
        Return T
    End Function

End Module
