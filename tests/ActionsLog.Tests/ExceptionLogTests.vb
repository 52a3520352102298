Imports SoftexEngine
Imports Xunit
Imports C = ActionsLog.ExceptionLogs_DAO

''' <summary>The exception log (ExceptionLogs_DAO and ExceptionLogs.ThrowException).</summary>
<Collection("Lang")>
Public Class ExceptionLogTests

    <Fact>
    Public Sub SaveData_keeps_exceptions_and_GetDataTable_pages_them_by_criteria()
        ' The random side number makes this run's source text unique, so the Source filter below
        ' matches only the three rows saved here, whatever the table already holds.
        Dim Source As String = "test source " & NewSide()
        Using DAO As New ExceptionLogs_DAO(ConStr(), "MC")
            For Each Text As String In {"disk full on drive", "printer jammed", "disk missing"}
                Assert.Equal(ZallevexDAO.Result.Success, DAO.SaveData(Text, Source).Result_)
            Next

            Dim Cols As New List(Of C.EnumColumns) From {C.EnumColumns.Serial, C.EnumColumns.Description, C.EnumColumns.Source}
            Dim BySource As New List(Of C.Criteria) From {New C.Criteria(C.EnumColumns.Source, ZallevexDAO.EnumDataType.Txt, Source, ZallevexDAO.EnumOperation.Equal)}
            ' RangeInfo(True, 1, 2) with a descending Serial sort returns the first page of two:
            ' the last two rows saved, newest first. Table d0 holds that page, and d1 holds the
            ' count of all matching rows, which stays 3.
            Dim Paged As DataSet = DAO.GetDataTable(Cols, BySource, New ZallevexDAO.RangeInfo(True, 1, 2), 0,
                                                    New List(Of C.SortColumn) From {New C.SortColumn(C.EnumColumns.Serial, True)})
            Assert.Equal({"disk missing", "printer jammed"}, Paged.Tables("d0").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Description"))).ToArray)
            Assert.Equal(3, CInt(Paged.Tables("d1").Rows(0)("RowsCount")))

            ' The new list copies the Source criterion and adds a Contains on Description. The
            ' expected rows show that both must hold, so "printer jammed" drops out.
            Dim Words As New List(Of C.Criteria)(BySource) From {New C.Criteria(C.EnumColumns.Description, ZallevexDAO.EnumDataType.Txt, "disk", ZallevexDAO.EnumOperation.Contains)}
            ' With Nothing as the range, every matching row comes back. A SortColumn given only
            ' its column orders the rows as they were saved.
            Dim Found As DataSet = DAO.GetDataTable(Cols, Words, Nothing, 0, New List(Of C.SortColumn) From {New C.SortColumn(C.EnumColumns.Serial)})
            Assert.Equal({"disk full on drive", "disk missing"}, Found.Tables("d0").Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Description"))).ToArray)
        End Using
    End Sub

    <Fact>
    Public Sub On_the_web_LogError_records_the_exception_through_ThrowException()
        ' The marker is searched for in Description with LIKE, so LogError has to carry the Where
        ' text into the stored description.
        Dim Where As String = " :: test " & NewSide()
        ' LogError runs inside the WebSession scope, so the web flag and the HttpContext session
        ' are set while it records. Disposing clears both before the table is read.
        Using Web As New WebSession(NewDB())
            ZallevexDAO.LogError(New InvalidOperationException("boom"), Where)
        End Using
        Dim Rows As DataTable = Query("select Description, Source from ExceptionsLog where Description like @w", New SqlClient.SqlParameter("@w", "%" & Where & "%"))
        ' Single() also checks that exactly one row carries the marker. Its Source is set by the
        ' library, whatever the caller passed.
        Assert.Equal("ActionsLog DLL", CStr(Rows.Rows.Cast(Of DataRow).Single()("Source")))
        Assert.Contains("boom", CStr(Rows.Rows(0)("Description")))
    End Sub

End Class
