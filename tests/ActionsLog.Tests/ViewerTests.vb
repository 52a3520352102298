Imports SoftexEngine
Imports Telerik.WinControls.UI
Imports Xunit

''' <summary>The raw-data viewer on a recorded master/detail (DataSet) snapshot.</summary>
<Collection("Lang")>
Public Class ViewerTests

    <Fact>
    Public Sub The_raw_data_viewer_shows_a_DataSet_snapshot_as_master_rows_over_their_details()
        Lang = Languages.English
        Dim Side As Integer = NewSide()
        Dim Levels As New DataTable("BasicTbl")
        ' Both tables carry RelationCol, which ties each employee to a level. The caption set here
        ' goes with the column the viewer is expected to hide.
        Levels.Columns.Add("RelationCol", GetType(Integer)).Caption = "Invisible"
        Levels.Columns.Add("Level", GetType(String))
        Levels.Rows.Add(1, "Head office")
        Levels.Rows.Add(2, "Sales")
        Dim Employees As New DataTable("DataTbl")
        Employees.Columns.Add("RelationCol", GetType(Integer)).Caption = "Invisible"
        Employees.Columns.Add("Employee", GetType(String))
        Employees.Columns.Add("Salary", GetType(Decimal))
        Employees.Rows.Add(1, "Mona", 5200.5D)
        Employees.Rows.Add(2, "Karim", 4100D)
        Employees.Rows.Add(2, "Hala", 3900D)
        Dim Chart As New DataSet("Chart")
        Chart.Tables.Add(Levels)
        Chart.Tables.Add(Employees)
        ' Initialize_EventsLog has to run before AddNewEvent, so the event is written to the test
        ' database under user 1.
        Initilization.Initialize_EventsLog(NewDB(), 1, "u", Nothing)
        ' The DataSet is stored as bytes together with its raw-data type. The row read back must
        ' record 2 as that type.
        GlobalFunctions.AddNewEvent(1, "chart", Side, 0, Chart, GlobalFunctions.EnumRawDataType.DataSet, Nothing)
        Dim Ev As DataRow = EventsOf(Side).Rows(0)
        Assert.Equal(2, CInt(Ev("RawDataType")))

        ' The form receives only the stored bytes and the type cast back to the enum, and rebuilds
        ' the master and detail tables from them.
        Using F As New FrmSecurityRawData(CType(Ev("RawData"), Byte()), CType(CInt(Ev("RawDataType")), GlobalFunctions.EnumRawDataType))
            F.Show()
            ' DoEvents lets the shown form finish loading and binding before the grid is read.
            Application.DoEvents()
            Assert.Equal({"Head office", "Sales"}, F.Data1.Rows.Cast(Of GridViewRowInfo).Select(Function(r) CStr(r.Cells("Level").Value)).ToArray)
            Assert.False(F.Data1.Columns("RelationCol").IsVisible)
            Dim Sales As GridViewRowInfo = F.Data1.Rows(1)
            ' Sales has RelationCol 2, so it holds the two employees with 2, in the order they
            ' were added, and it is shown expanded.
            Assert.True(Sales.IsExpanded)
            Assert.Equal({"Karim", "Hala"}, Sales.ChildRows.Select(Function(r) CStr(r.Cells("Employee").Value)).ToArray)
            ' The Decimal Salary column of the child template gets a two-decimal, grouped format.
            Assert.Equal("{0:n2}", F.Data1.Templates(0).Columns("Salary").FormatString)
            F.Close()
        End Using
    End Sub

End Class
