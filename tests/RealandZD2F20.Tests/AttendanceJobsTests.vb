Imports Xunit

''' <summary>
''' The five jobs of FrmMain, each from the program's start, on records put into the
''' stand-in's attendance database.
''' </summary>
<Collection("AttendanceDb")>
Public Class AttendanceJobsTests
    ''' <summary>
    ''' Script line that makes the driver print a "ROWS n" line and then one "ROW" line per shown
    ''' row of Grd, in this column order, which is the order Row builds its expected strings in.
    ''' </summary>
    Private Shared ReadOnly Grid As String = "grid Grd Count_,WorkerCode_,DateX_Str,TimeX_Str"

    ''' <summary>
    ''' Builds one expected grid line with this process's current culture, so it matches only if the
    ''' program's DateX_Str and TimeX_Str columns use the same short-date and long-time formats; for
    ''' example Row(1, 1, #3/1/2024 5:00 PM#) gives "1,1," followed by those two texts.
    ''' </summary>
    Private Shared Function Row(ByVal Count As Integer, ByVal Worker As Integer, ByVal D As Date) As String
        Return Count & "," & Worker & "," & D.ToShortDateString & "," & D.ToLongTimeString
    End Function

    ''' <summary>
    ''' Joins the script groups into one script, keeping their order, so the steps run one after
    ''' another in a single program start.
    ''' </summary>
    Private Shared Function Lines(ParamArray Groups()() As String) As String()
        Return Groups.SelectMany(Function(G) G).ToArray()
    End Function

    ''' <summary>
    ''' The driver parses these values as yyyy-MM-dd, whatever the current culture is.
    ''' </summary>
    Private Shared Function Dates(ByVal FromDate As String, ByVal ToDate As String) As String()
        Return {"set txtFromDate=" & FromDate, "set txtToDate=" & ToDate}
    End Function

    ''' <summary>
    ''' Five records: workers 2 and 1 on 1 March, worker 1 on 2 March, worker 3 on 5 March (the only
    ''' one passed True), and worker 4 one minute before 1 March, so it falls outside every range
    ''' these tests choose.
    ''' </summary>
    Private Shared Sub SeedMarch()
        Seed(Record(2, #3/1/2024 8:00:00 AM#), Record(1, #3/2/2024 9:00:00 AM#), Record(1, #3/1/2024 5:00:00 PM#),
             Record(3, #3/5/2024 8:00:00 AM#, True), Record(4, #2/29/2024 11:59:00 PM#))
    End Sub

    <Fact>
    Public Sub ConnectAndList_ShowsTheRecordsBetweenTheDates_SortedByWorkerThenDate()
        ' For 1 to 2 March three records remain. Sorted by worker and then by date they are worker
        ' 1 at 5 PM on 1 March, worker 1 on 2 March, and worker 2 on 1 March, and Count_ numbers
        ' them 1 to 3 in that order.
        SeedMarch()

        ' TConnect is brought forward again before the panels are read, because a control on a
        ' hidden tab page reports Visible as False whatever its own setting is.
        Dim Run = ProgramRun.Run("listtest", ProgramRun.NewHome(), Lines(ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-02"),
                                 {"click btnConnectAndFilter", "show TAttendance.SelectedTab.Name", Grid, "tab TConnect",
                                  "show PanelConnect.Visible", "show PanelConnectButton.Visible", "show PanelFilterButton.Visible", "close"}))

        Assert.Empty(Run.Messages())
        Assert.Equal("TSheet", Run.Shown("TAttendance.SelectedTab.Name"))
        Assert.Equal({Row(1, 1, #3/1/2024 5:00:00 PM#), Row(2, 1, #3/2/2024 9:00:00 AM#), Row(3, 2, #3/1/2024 8:00:00 AM#)}, Run.GridRows())
        Assert.Equal("False", Run.Shown("PanelConnect.Visible"))
        Assert.Equal("False", Run.Shown("PanelConnectButton.Visible"))
        Assert.Equal("True", Run.Shown("PanelFilterButton.Visible"))
    End Sub

    <Fact>
    Public Sub ConnectAndList_RejectsAWrongPasswordOrDatabase_AndAStartAfterTheEnd_AndSaysWhenNoRecordsAreFound()
        SeedMarch()

        ' Four attempts: a wrong password, a database that does not exist, a start date after the
        ' end date, and an April range that holds no records. Each attempt reads which tab is in
        ' front.
        Dim Run = ProgramRun.Run("listtest", ProgramRun.NewHome(), Lines(ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-02"),
                                 {"set txtPassword=wrong", "click btnConnectAndFilter", "show TAttendance.SelectedTab.Name",
                                  "set txtPassword=" & AttendanceDb.Password, "set txtDBName=NoSuchClock", "click btnConnectAndFilter", "show TAttendance.SelectedTab.Name",
                                  "set txtDBName=" & AttendanceDb.DatabaseName}, Dates("2024-03-02", "2024-03-01"),
                                 {"click btnConnectAndFilter", "show TAttendance.SelectedTab.Name"}, Dates("2024-04-01", "2024-04-30"),
                                 {"click btnConnectAndFilter", "show Grd.TableElement.Text", "show TAttendance.SelectedTab.Name", Grid, "close"}))

        ' The two connection failures show an empty caption before the colon. The date check shows
        ' the program's name as its caption, and the empty April range shows no message box.
        Assert.Equal({": Unexpected Error Occurd!", ": Unexpected Error Occurd!", "RealandZD2F20: Please Selected Valid Dates!"}, Run.Messages())
        ' One reading per click: all three rejected attempts stay on TConnect, and only the empty
        ' but valid range moves to TSheet.
        Assert.Equal({"TConnect", "TConnect", "TConnect", "TSheet"}, Run.ShownAll("TAttendance.SelectedTab.Name"))
        Assert.Equal("No Data Were Found In The Selected Dates", Run.Shown("Grd.TableElement.Text"))
        Assert.Empty(Run.GridRows())
    End Sub

    <Fact>
    Public Sub Filter_ListsAgainWithOtherDatesAndOnlyAutoIdentifiedRecordsWhenTicked()
        SeedMarch()

        ' TConnect is brought forward before each btnFilter click, because a button on a hidden
        ' page takes no click. The listing of 1 March alone gives workers 1 and 2.
        Dim Run = ProgramRun.Run("filtertest", ProgramRun.NewHome(), Lines(ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-01"),
                                 {"click btnConnectAndFilter", Grid, "tab TConnect"}, Dates("2024-03-02", "2024-03-05"), {"click btnFilter", Grid, "tab TConnect",
                                  "set ChkAutoIdentification=True", "click btnFilter", Grid, "close"}))

        Assert.Empty(Run.Messages())
        Assert.Equal({Row(1, 1, #3/1/2024 5:00:00 PM#), Row(2, 2, #3/1/2024 8:00:00 AM#)}, Run.GridRows(0))
        ' From 2 to 5 March, worker 2's record of 1 March drops out and worker 3 comes in, and
        ' Count_ starts again at 1.
        Assert.Equal({Row(1, 1, #3/2/2024 9:00:00 AM#), Row(2, 3, #3/5/2024 8:00:00 AM#)}, Run.GridRows(1))
        ' With the box ticked, only worker 3's record remains, the one seeded with True.
        Assert.Equal({Row(1, 3, #3/5/2024 8:00:00 AM#)}, Run.GridRows(2))
    End Sub

    <Fact>
    Public Sub SaveSheet_WritesTheArgumentsXml_WithTableTblX()
        SeedMarch()
        ' The file is named after the program's argument, savetest, and lies in the program
        ' folder.
        Dim Sheet As String = IO.Path.Combine(ProgramRun.Folder, "savetest.xml")

        Dim Run = ProgramRun.Run("savetest", ProgramRun.NewHome(), Lines(ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-02"),
                                 {"click btnConnectAndFilter", "click btnSaveSheet", "close"}))

        Assert.Equal({"RealandZD2F20: Attendance Log Saved Successfully!"}, Run.Messages())
        Dim Ds As New DataSet
        Ds.ReadXml(Sheet)
        ' The worker codes of the three listed records, in the sorted order of the grid.
        Assert.Equal({"1", "1", "2"}, Ds.Tables("TblX").Rows.Cast(Of DataRow).Select(Function(R) CStr(R("WorkerCode_"))).ToArray())
    End Sub

    <Fact>
    Public Sub ClearLog_EmptiesTheLog_AndWritesABackupOfTheRows()
        SeedMarch()
        Dim Backups As String = IO.Path.Combine(ProgramRun.Folder, "Backups")
        IO.Directory.CreateDirectory(Backups)
        ' Taken before the run, so that backups left by earlier runs are not counted as new.
        Dim Before As String() = IO.Directory.GetFiles(Backups)

        ' btnClearLog is clicked once before any listing and must say there is nothing to clear.
        ' After listing, "answer Yes" confirms the warning.
        Dim Run = ProgramRun.Run("cleartest", ProgramRun.NewHome(), Lines({"tab TSheet", "click btnClearLog", "tab TConnect"}, ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-02"),
                                 {"click btnConnectAndFilter", "answer Yes", "click btnClearLog", Grid, "close"}))

        Assert.Equal({": Nothing To Clear!", "Attenntion: Clearing Log Will Clear All The Data Inside The Attendance Log. / Do You Want To Continue?"}, Run.Messages())
        Assert.Equal(0, CountRecords())
        Assert.Empty(Run.GridRows())
        Dim Written As String = Assert.Single(IO.Directory.GetFiles(Backups).Except(Before))
        Dim Ds As New DataSet
        Ds.ReadXml(Written)
        ' The backup holds the three listed rows, while CountRecords shows that all five records
        ' were removed from the log.
        Assert.Equal(3, Ds.Tables(0).Rows.Count)
    End Sub

    <Fact>
    Public Sub ClearLog_KeepsTheLog_WhenItsBackupCannotBeWritten()
        SeedMarch()
        Dim Backups As String = IO.Path.Combine(ProgramRun.Folder, "Backups"), Aside As String = Backups & "-aside"
        ' A Backups folder that already exists is moved aside so that a plain file can take its
        ' name.
        If IO.Directory.Exists(Backups) Then IO.Directory.Move(Backups, Aside)
        ' A file where the backup folder goes, so no backup can be written in it.
        IO.File.WriteAllText(Backups, "")
        ' The Finally block puts the folder back even when an assertion fails, so later tests
        ' still find it.
        Try
            Dim Run = ProgramRun.Run("cleartest", ProgramRun.NewHome(), Lines(ProgramRun.ConnectionLines(), Dates("2024-03-01", "2024-03-02"),
                                     {"click btnConnectAndFilter", "answer Yes", "click btnClearLog", "close"}))

            Assert.Equal(": Unexpected Error Occurd!", Run.Messages().Last)
            ' All five seeded records must still be there when the backup could not be written.
            Assert.Equal(5, CountRecords())
        Finally
            IO.File.Delete(Backups)
            If IO.Directory.Exists(Aside) Then IO.Directory.Move(Aside, Backups)
        End Try
    End Sub

    <Fact>
    Public Sub Panels_CollapseAndExpandFromTheirLabels()
        Dim Run = ProgramRun.Run("paneltest", ProgramRun.NewHome(),
                                 "show PanelConnect.Height", "click lblConnection", "show PanelConnect.Height", "click lblConnection", "show PanelConnect.Height",
                                 "show PanelFilter.Height", "click lblFilters", "show PanelFilter.Height", "click lblFilters", "show PanelFilter.Height", "close")

        Dim Connect = Run.ShownAll("PanelConnect.Height")
        ' Each label click switches the panel between its first height and 25, and the second
        ' click brings back the first value.
        Assert.Equal({Connect(0), "25", Connect(0)}, Connect)
        Dim Filter = Run.ShownAll("PanelFilter.Height")
        Assert.Equal({Filter(0), "25", Filter(0)}, Filter)
        ' Without this check, a panel that started at 25 would pass the toggle assertions without
        ' any change.
        Assert.True(CInt(Connect(0)) > 25 AndAlso CInt(Filter(0)) > 25)
    End Sub

    <Fact>
    Public Sub ConnectionSettings_ComeBackAtTheNextStart()
        ' Both runs use the same home folder, so the settings saved by the first run are the ones
        ' the second run reads.
        Dim Home As String = ProgramRun.NewHome()

        ProgramRun.Run("settingstest", Home, "set txtComputerName=127.0.0.1,14399", "set txtDBName=OtherClock", "set txtLogin=clockuser", "set txtPassword=secret", "close")
        Dim Run = ProgramRun.Run("settingstest", Home, "show txtComputerName.Text", "show txtDBName.Text", "show txtLogin.Text", "show txtPassword.Text", "close")

        Assert.Equal("127.0.0.1,14399", Run.Shown("txtComputerName.Text"))
        Assert.Equal("OtherClock", Run.Shown("txtDBName.Text"))
        Assert.Equal("clockuser", Run.Shown("txtLogin.Text"))
        ' The password does not come back, while the other three fields do.
        Assert.Equal("", Run.Shown("txtPassword.Text"))
    End Sub
End Class
