Imports System.Windows.Forms
Imports SoftexEngine
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>
''' Browsing the log in FrmSecurityLogs, opening the details and raw-data viewers from
''' it, and exporting it to Excel. The windows open under Xvfb.
''' </summary>
<Collection("Lang")>
Public Class BrowseTests

    ''' <summary>
    ''' Each instance takes its own side code from NewSide; the browser filters on it, and the
    ''' constructor also writes one event on Side + 1 that the listing must leave out.
    ''' </summary>
    Private ReadOnly Side As Integer = NewSide()

    ''' <summary>Two org-chart events of user 5 on this test's side code, and one of another side.</summary>
    Public Sub New()
        ' Captions such as "Delete Org. Chart Level" are asserted in English, and the Lang
        ' collection keeps xUnit from running these tests alongside others that change this shared
        ' language setting.
        Lang = Languages.English
        ' User 5 "Mona" matches the UsersTable that OpenLog passes to the browser, so every listed
        ' event's UserName resolves to "Mona".
        Using A As New Actions_MarketControl(NewDB(), 5, "Mona")
            Dim Chart As New DataTable("Chart")
            Chart.Columns.Add("serial", GetType(Integer))
            Chart.Columns.Add("name", GetType(String))
            Chart.Rows.Add(1, "Branch")
            ' The older event, with transid 1, a one-row DataTable snapshot and the detail
            ' Level=Top; newest-first ordering puts it at grid row 1.
            A.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_AddChart, "alpha chart", Side, 1, Chart, GlobalFunctions.EnumRawDataType.DataTable,
                          New List(Of Pairs) From {New Pairs With {.KeyName = "Level", .KeyValue = "Top"}})
            ' The newer event, with neither snapshot nor details; it lands at grid row 0 and gives
            ' the "no ... available" messages.
            A.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_DeleteLevel, "beta level", Side, 2, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing)
            ' Same action type but on Side + 1, so a side filter that worked would drop it from
            ' every listing here.
            A.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_DeleteLevel, "beta elsewhere", Side + 1, 3, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing)
        End Using
    End Sub

    ''' <summary>The log browser of this side code's org-chart events, shown.</summary>
    Private Function OpenLog() As FrmSecurityLogs
        ' Opened on the whole org-chart group of action types and on this test's side code.
        Dim F As New FrmSecurityLogs(UsersTable(5, "Mona"), Actions_MarketControl.EnumActions.OrgChart_All, Side, "", False)
        F.Show()
        ' Processes the pending window messages, so the shown form settles before the filter
        ' fields are set.
        Application.DoEvents()
        ' Clears the text filter and allows up to 100 results, so a search from this state lists
        ' both events on this side.
        F.txtDesc.Text = ""
        F.txtMaxResultsCount.Value = 100
        Return F
    End Function

    Private Shared Function Column(ByVal F As FrmSecurityLogs, ByVal Name As String) As String()
        ' Reads one named cell from every grid row, in display order, as strings, so whole columns
        ' can be compared with a single Assert.Equal.
        Return F.GRD.Rows.Cast(Of GridViewRowInfo).Select(Function(r) CStr(r.Cells(Name).Value)).ToArray
    End Function

    <Fact>
    Public Sub Opened_on_a_branch_it_lists_that_sides_events_newest_first_with_type_and_user_names()
        Using F As FrmSecurityLogs = OpenLog()
            ' "beta level" was added after "alpha chart", so it comes first.
            Assert.Equal({"beta level", "alpha chart"}, Column(F, "Description"))
            Assert.Equal({"Delete Org. Chart Level", "Add Organization Chart"}, Column(F, "ActionTypeName"))
            Assert.Equal({"Mona", "Mona"}, Column(F, "UserName"))
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Search_filters_by_type_description_and_count()
        Using F As FrmSecurityLogs = OpenLog()
            ' "alph" is only part of "alpha chart" and doesn't occur in "beta level", so only the
            ' older event stays.
            F.txtDesc.Text = "alph"
            F.btnSearch.PerformClick()
            Assert.Equal({"alpha chart"}, Column(F, "Description"))

            F.txtDesc.Text = ""
            ' Narrows the type filter to a single action type; only the beta event on this side
            ' has it.
            F.txtActionType.LockOnKey(Actions_MarketControl.EnumActions.OrgChart_DeleteLevel)
            F.btnSearch.PerformClick()
            Assert.Equal({"beta level"}, Column(F, "Description"))

            F.txtActionType.LockOnKey(Actions_MarketControl.EnumActions.OrgChart_All)
            ' Back to every type but capped at one result, which keeps only the newest event.
            F.txtMaxResultsCount.Value = 1
            F.btnSearch.PerformClick()
            Assert.Equal({"beta level"}, Column(F, "Description"))
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub A_span_over_45_days_is_refused_and_the_list_kept()
        Using F As FrmSecurityLogs = OpenLog(), D As New Dialogs
            ' A 46-day span must be refused with a message naming 45 days, while the grid keeps
            ' its two earlier rows.
            F.txtFrom.Value = Today.AddDays(-46)
            F.txtTo.Value = Today
            F.btnSearch.PerformClick()
            Assert.Contains("45 days", D.Messages.Single)
            Assert.Equal(2, F.GRD.Rows.Count)
            F.txtFrom.Value = Today.AddDays(-45)
            ' A span of exactly 45 days is accepted, so no second message is collected.
            F.btnSearch.PerformClick()
            Assert.Single(D.Messages)
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub The_clip_menu_opens_the_details_and_raw_data_of_the_current_event()
        Using F As FrmSecurityLogs = OpenLog(), D As New Dialogs
            ' The viewer handlers overwrite these values, so if a viewer never opens the asserts
            ' below fail instead of passing.
            Dim Details As String() = Nothing, RawRows As Integer = -1
            ' Reads the details viewer's grid as "Key=Value" strings before Dialogs closes the
            ' modal window.
            D.OnForm("FrmSecurityDetails") = Sub(W) Details = CType(W, FrmSecurityDetails).Data1.Rows.Cast(Of GridViewRowInfo).Select(Function(r) CStr(r.Cells("KeyName").Value) & "=" & CStr(r.Cells("KeyValue").Value)).ToArray
            D.OnForm("FrmSecurityRawData") = Sub(W) RawRows = CType(W, FrmSecurityRawData).Data1.Rows.Count
            ' Row 1 is the alpha event, the only one with a details pair and a raw-data snapshot.
            F.GRD.CurrentRow = F.GRD.Rows(1)
            F.MenuViewDetails.PerformClick()
            F.MenuViewData.PerformClick()
            Assert.Equal({"Level=Top"}, Details)
            Assert.Equal(1, RawRows)

            ' The newer event has neither: the browser says so instead of opening a viewer.
            F.GRD.CurrentRow = F.GRD.Rows(0)
            F.MenuViewDetails.PerformClick()
            F.MenuViewData.PerformClick()
            Assert.Equal({"There are no Details available", "There are no Raw Data available"}, D.Messages.ToArray)
            F.Close()
        End Using
    End Sub

    <Fact>
    Public Sub Save_exports_the_listed_events_to_an_Excel_file()
        ' The file name carries the side code, so separate runs write separate files.
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "ActionsLog_" & Side & ".xls")
        Using F As FrmSecurityLogs = OpenLog(), D As New Dialogs
            ' Dialogs types this path into the save dialog and presses Save.
            D.SaveAs = Path
            ' Raises the button's Click through Control's protected OnClick method, passing empty
            ' event args.
            GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(F.btnSave, {EventArgs.Empty})
            Assert.Equal({"Data Exported Successfully . . ."}, D.Messages.ToArray)
            ' The temporary details column is gone from the grid again.
            Assert.Null(F.GRD.Columns.Cast(Of GridViewDataColumn).FirstOrDefault(Function(c) c.Name = "DynamicDetailsStr"))
            F.Close()
        End Using
        ' Read only after the form is closed; the export is XML spreadsheet text, so plain
        ' substring checks work.
        Dim Xml As String = IO.File.ReadAllText(Path)
        IO.File.Delete(Path)
        Assert.Contains("<Workbook", Xml)
        Assert.Contains("Events Log", Xml)
        Assert.Contains("Action Type", Xml)
        Assert.Contains("Delete Org. Chart Level", Xml)
        ' The alpha event's raw-data row (name "Branch") appears in the export as "column: value"
        ' text.
        Assert.Contains("name: Branch", Xml)
    End Sub

End Class
