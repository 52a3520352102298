Imports Xunit

''' <summary>The program's start: with its argument the window opens, without it ends.</summary>
Public Class StartTests

    ''' <summary>
    ''' The argument names starttest.xml in the program folder, and the start must delete that file.
    ''' </summary>
    <Fact>
    Public Sub Start_WithArgument_OpensTheConnectPage_AndDeletesTheLastSheet()
        Dim OldSheet As String = IO.Path.Combine(ProgramRun.Folder, "starttest.xml")
        IO.File.WriteAllText(OldSheet, "<NewDataSet />")

        Dim Run = ProgramRun.Run("starttest", ProgramRun.NewHome(),
                                 "show TAttendance.SelectedTab.Name", "show PanelConnect.Visible", "show PanelFilter.Visible",
                                 "show PanelConnectButton.Visible", "show PanelFilterButton.Visible", "show txtComputerName.Text", "close")

        Assert.Equal("TConnect", Run.Shown("TAttendance.SelectedTab.Name"))
        Assert.Equal("True", Run.Shown("PanelConnect.Visible"))
        Assert.Equal("True", Run.Shown("PanelFilter.Visible"))
        Assert.Equal("True", Run.Shown("PanelConnectButton.Visible"))
        Assert.Equal("False", Run.Shown("PanelFilterButton.Visible"))
        ' Value the connect page shows at the start of a fresh home folder, with no saved
        ' settings.
        Assert.Equal("127.0.0.1,14330", Run.Shown("txtComputerName.Text"))
        Assert.Empty(Run.Messages())
        Assert.False(IO.File.Exists(OldSheet))
        ' "END" means the program's Main returned after the close command.
        Assert.Contains("END", Run.Lines())
    End Sub

    <Fact>
    Public Sub Start_WithoutArgument_SaysNoArgumentsPassed_AndEnds()
        ' Without an argument FrmMain is never shown, so the driver never runs the script's show
        ' command.
        Dim Run = ProgramRun.Run(Nothing, ProgramRun.NewHome(), "show TAttendance.SelectedTab.Name")

        Assert.Equal({"Error!: Cannot Start Application / No Arguments Passed!"}, Run.Messages())
        ' Exit code 0 comes from the driver's own return, so it rules out the timeout (2) and the
        ' driver error (3).
        Assert.Equal(0, Run.ExitCode)
        Assert.DoesNotContain(Run.Lines(), Function(L) L.StartsWith("TAttendance"))
    End Sub
End Class
