Imports System.Data.SqlClient
Imports MC_Shared
Imports Xunit
Imports C = MC_Shared.Checks_DAO
Imports B = MC_Shared.Banks_DAO

''' <summary>
''' The rules the generated DAO shape rests on, grouped: filters of every operator and data type
''' (bound as parameters, as Checks_DAO does, and written inline, as Banks_DAO does), paging with
''' RowsCount, top/random/group by, a duplicate key (2601) reported as SavedBefore, and the
''' caller's transaction, UpdateDataTable, DeleteSomeItems and the column properties.
''' </summary>
Public Class DaoRuleTests

#Region "Rows"
    ''' <summary>Three cheques on bank K: (ali, 100, day 45010, status 1), (omar, 200, 45020, 2), (ali omar, 300, 45030, 3).</summary>
    Private Function ThreeCheques(ByVal D As C, ByVal K As Integer) As Integer()
        ' Each cheque's Manualno starts with A, B or C and ends with K, so Found can name a cheque
        ' by its first letter. The array keeps save order, so S(0) is the 100 cheque and S(1) the
        ' 200 cheque in the delete test.
        Return {Added(D.SaveData(0, 45010, 100D, "ali " & K, "b", 1, 0, 1, "", "A" & K, 0, K, "", 0, 1, 1D)),
                Added(D.SaveData(0, 45020, 200D, "omar " & K, "b", 2, 0, 1, "", "B" & K, 0, K, "", 0, 1, 1D)),
                Added(D.SaveData(0, 45030, 300D, "ali omar " & K, "b", 3, 0, 1, "", "C" & K, 0, K, "", 0, 1, 1D))}
    End Function

    ''' <summary>
    ''' Every Found call and the paging test start from this bank filter, so rows saved under any
    ''' other K never reach an assertion.
    ''' </summary>
    Private Function Bank(ByVal K As Integer) As C.Criteria
        Return New C.Criteria(C.EnumColumns.Bank, SoftexDAO.EnumDataType.Int, K, SoftexDAO.EnumOperation.Equal)
    End Function

    ''' <summary>The Manualno values GetDataTable gives for bank K and the extra criteria, sorted.</summary>
    Private Function Found(ByVal D As C, ByVal K As Integer, ByVal ParamArray More() As C.Criteria) As String
        ' The bank filter comes first and the extra criteria follow it, so a bracketed pair in
        ' More reads as Bank = K And ( … ).
        Dim Filters As New List(Of C.Criteria) From {Bank(K)}
        Filters.AddRange(More)
        ' Only Manualno is selected and it is also the sort column, so the rows come back A, B, C
        ' whatever order they were saved in; the rows are in table "d0".
        Dim Rows As DataTable = D.GetDataTable(New List(Of C.EnumColumns) From {C.EnumColumns.Manualno}, Filters,
                                               SortColumns:=New List(Of C.SortColumn) From {New C.SortColumn(C.EnumColumns.Manualno)}).Tables("d0")
        ' Substring(0, 1) drops the K suffix, so the expected strings stay fixed, such as "A,C";
        ' no matching rows gives "".
        Return String.Join(",", Rows.Rows.Cast(Of DataRow)().Select(Function(R) CStr(R("Manualno")).Substring(0, 1)))
    End Function

    ''' <summary>The Accno values GetListDataObj gives for branch K and the extra criteria, sorted.</summary>
    Private Function Accnos(ByVal D As B, ByVal K As Integer, ByVal ParamArray More() As B.Criteria) As String
        ' Branch plays the part Bank plays in Found: SaveData's tenth argument is K, so only this
        ' test's banks are listed.
        Dim Filters As New List(Of B.Criteria) From {New B.Criteria(B.EnumColumns.Branch, SoftexDAO.EnumDataType.Int, K, SoftexDAO.EnumOperation.Equal)}
        Filters.AddRange(More)
        ' GetListDataObj returns objects rather than a DataSet, so Accno is read as a property;
        ' sorting by Accno makes the order acc1, acc2, acc3.
        Return String.Join(",", D.GetListDataObj(New List(Of B.EnumColumns) From {B.EnumColumns.Accno}, Filters,
                                                 SortColumns:=New List(Of B.SortColumn) From {New B.SortColumn(B.EnumColumns.Accno)}).Select(Function(I) I.Accno))
    End Function
#End Region

    <Fact>
    Public Sub Filters_select_by_every_operator_and_data_type()
        Dim K As Integer = NewKey()
        Using D As New C(ConStr, DBName)
            ThreeCheques(D, K)
            ' With no extra criteria all three cheques come back, which is the base the narrower
            ' results below are checked against.
            Assert.Equal("A,B,C", Found(D, K))
            ' Amounts 100, 200 and 300 against > 150 keep 200 (B) and 300 (C).
            Assert.Equal("B,C", Found(D, K, New C.Criteria(C.EnumColumns.Amount, SoftexDAO.EnumDataType.Dec, 150D, SoftexDAO.EnumOperation.GreaterThan)))
            ' <= includes the bound, so 200 (B) stays along with 100 (A).
            Assert.Equal("A,B", Found(D, K, New C.Criteria(C.EnumColumns.Amount, SoftexDAO.EnumDataType.Dec, 200D, SoftexDAO.EnumOperation.LessThanAndEqual)))
            Assert.Equal("A,C", Found(D, K, New C.Criteria(C.EnumColumns.Status, SoftexDAO.EnumDataType.Int, 2, SoftexDAO.EnumOperation.NotEqual)))
            ' Days 45010, 45020 and 45030 against 45015..45030 keep B and C; C sits on the upper
            ' bound, so Between is inclusive.
            Assert.Equal("B,C", Found(D, K, New C.Criteria(C.EnumColumns.Paydate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, 45015, 45030), SoftexDAO.EnumOperation.Between)))
            ' The same bounds with False as the first RangeInfo argument return every cheque, so
            ' that flag switches the range filter off.
            Assert.Equal("A,B,C", Found(D, K, New C.Criteria(C.EnumColumns.Paydate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(False, 45015, 45030), SoftexDAO.EnumOperation.Between)))
            ' Statuses are 1, 2 and 3, so the list {1, 3} picks A and C, and NotEqualList leaves
            ' only B.
            Assert.Equal("A,C", Found(D, K, New C.Criteria(C.EnumColumns.Status, SoftexDAO.EnumDataType.ListOfInteger, New List(Of Integer) From {1, 3}, SoftexDAO.EnumOperation.EqualList)))
            Assert.Equal("B", Found(D, K, New C.Criteria(C.EnumColumns.Status, SoftexDAO.EnumDataType.ListOfInteger, New List(Of Integer) From {1, 3}, SoftexDAO.EnumOperation.NotEqualList)))
            ' Equal compares the whole text, so the value must carry the K suffix that
            ' ThreeCheques appends.
            Assert.Equal("B", Found(D, K, New C.Criteria(C.EnumColumns.Manualno, SoftexDAO.EnumDataType.Txt, "B" & K, SoftexDAO.EnumOperation.Equal)))
            ' The value is used as a LIKE pattern: "ali%" matches "ali K" and "ali omar K" but not
            ' "omar K".
            Assert.Equal("A,C", Found(D, K, New C.Criteria(C.EnumColumns.Person, SoftexDAO.EnumDataType.Txt, "ali%", SoftexDAO.EnumOperation.Like_)))
            ' Contains splits the text into words; And_ needs both words, so only "ali omar K"
            ' matches, while OR_ on the next line accepts either word and finds all three.
            Assert.Equal("C", Found(D, K, New C.Criteria(C.EnumColumns.Person, SoftexDAO.EnumDataType.Txt, "ali omar", SoftexDAO.EnumOperation.Contains, ContainsSearchType:=SoftexDAO.EnumCondition_And_Or.And_)))
            Assert.Equal("A,B,C", Found(D, K, New C.Criteria(C.EnumColumns.Person, SoftexDAO.EnumDataType.Txt, "ali omar", SoftexDAO.EnumOperation.Contains, ContainsSearchType:=SoftexDAO.EnumCondition_And_Or.OR_)))
            ' Two spaces between the words search as one.
            Assert.Equal("C", Found(D, K, New C.Criteria(C.EnumColumns.Person, SoftexDAO.EnumDataType.Txt, "ali  omar", SoftexDAO.EnumOperation.Contains, ContainsSearchType:=SoftexDAO.EnumCondition_And_Or.And_)))
            ' Bank = K and (Status = 1 or Status = 3)
            Assert.Equal("A,C", Found(D, K, New C.Criteria(C.EnumColumns.Status, SoftexDAO.EnumDataType.Int, 1, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.OpenBracket),
                                      New C.Criteria(C.EnumColumns.Status, SoftexDAO.EnumDataType.Int, 3, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.OR_, SoftexDAO.EnumConditionPosition.CloseBracket)))
        End Using
    End Sub

    <Fact>
    Public Sub Filters_written_inline_select_the_same()
        Dim K As Integer = NewKey()
        Using D As New B(ConStr, DBName)
            For i As Integer = 1 To 3
                ' Bank i gets status i and Accno "acci", all on branch K, so the status filters
                ' below map directly onto Accno values.
                Added(D.SaveData(0, "bank" & i & " " & K, "", "acc" & i, "", "", "", "", i, K, 0))
            Next
            Assert.Equal("acc1,acc2,acc3", Accnos(D, K))
            ' Between 2 and 3 is inclusive here too, keeping statuses 2 and 3.
            Assert.Equal("acc2,acc3", Accnos(D, K, New B.Criteria(B.EnumColumns.Status, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, 2, 3), SoftexDAO.EnumOperation.Between)))
            Assert.Equal("acc1,acc3", Accnos(D, K, New B.Criteria(B.EnumColumns.Status, SoftexDAO.EnumDataType.ListOfInteger, New List(Of Integer) From {1, 3}, SoftexDAO.EnumOperation.EqualList)))
            ' The text is written into the SQL here, yet Equal still matches only the exact Accno.
            Assert.Equal("acc2", Accnos(D, K, New B.Criteria(B.EnumColumns.Accno, SoftexDAO.EnumDataType.Txt, "acc2", SoftexDAO.EnumOperation.Equal)))
            ' Two text criteria on one column: Accno = acc1 or Accno = acc3.
            Assert.Equal("acc1,acc3", Accnos(D, K, New B.Criteria(B.EnumColumns.Accno, SoftexDAO.EnumDataType.Txt, "acc1", SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.OpenBracket),
                                            New B.Criteria(B.EnumColumns.Accno, SoftexDAO.EnumDataType.Txt, "acc3", SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.OR_, SoftexDAO.EnumConditionPosition.CloseBracket)))
            ' LessThan excludes the bound: statuses 1 and 2 stay and 3 goes.
            Assert.Equal("acc1,acc2", Accnos(D, K, New B.Criteria(B.EnumColumns.Status, SoftexDAO.EnumDataType.Int, 3, SoftexDAO.EnumOperation.LessThan)))
            ' A Boolean value is bound as a parameter: Status = True finds status 1.
            Assert.Equal("acc1", Accnos(D, K, New B.Criteria(B.EnumColumns.Status, SoftexDAO.EnumDataType.Boolean_, True, SoftexDAO.EnumOperation.Equal)))
        End Using
    End Sub

    ''' <summary>A text column filtered by Equal and by Contains finds its row in the DAOs that name their text parameters by GetSqlParameterName.</summary>
    <Fact>
    Public Sub Text_filters_find_the_row_by_Equal_and_Contains()
        ' The one text T goes into every table below, so the same value tests both operators for
        ' each DAO.
        Dim T As String = "text" & NewKey()
        ' The Clients serial is also the expected row for the clients view DAO, and the suppliers
        ' serial for the suppliers view DAO, because those tuples expect the rows inserted into
        ' the base tables.
        Dim Client As Integer = InsertRow("Clients", "Name", T, "Status", 1)
        Dim Supplier As Integer = InsertRow("suppliers", "Name", T, "Status", 1)
        ' Each tuple holds a DAO typed as Object (so its calls bind late), the text column to
        ' filter on, and the Serial that must come back.
        For Each R As Tuple(Of Object, String, Integer) In {Tuple.Create(Of Object, String, Integer)(New Clients_DAO(ConStr, DBName), "Name", Client),
                Tuple.Create(Of Object, String, Integer)(New ClientsItemsLocks_DAO(ConStr, DBName), "Remarks", InsertRow("ClientsItemsLocks", "Remarks", T)),
                Tuple.Create(Of Object, String, Integer)(New Maingroups_DAO(ConStr, DBName), "Name", InsertRow("Maingroups", "Name", T)),
                Tuple.Create(Of Object, String, Integer)(New View_WebAccess_Clients_DAO(ConStr, DBName), "Name", Client),
                Tuple.Create(Of Object, String, Integer)(New View_WebAccess_Suppliers_DAO(ConStr, DBName), "Name", Supplier)}
            For Each Op As String In {"Equal", "Contains"}
                ' Kind and Op are passed as names, so one call shape covers every DAO and both
                ' operators.
                Dim Rows As DataTable = Listed(R.Item1, R.Item2, T, Kind:="Txt", Op:=Op).Tables("d0")
                ' The result must be exactly the one expected serial; any other row holding T
                ' would make the array differ.
                Assert.Equal({R.Item3}, Rows.Rows.Cast(Of DataRow)().Select(Function(X) CInt(X("Serial"))).ToArray())
            Next
            ' The DAO is disposed only after both operators have been checked against it.
            R.Item1.Dispose()
        Next
    End Sub

    <Fact>
    Public Sub Paging_gives_the_page_and_RowsCount_top_random_and_group_by()
        Dim K As Integer = NewKey()
        Using D As New C(ConStr, DBName)
            ThreeCheques(D, K)
            ' Calling ThreeCheques twice gives six rows on bank K, with each amount appearing
            ' twice.
            ThreeCheques(D, K)
            Dim Cols As New List(Of C.EnumColumns) From {C.EnumColumns.Serial, C.EnumColumns.Amount}
            Dim Filters As New List(Of C.Criteria) From {Bank(K)}
            ' Amount sorts descending and Serial breaks the ties, so rows with equal amounts still
            ' keep a fixed order across pages.
            Dim ByAmount As New List(Of C.SortColumn) From {New C.SortColumn(C.EnumColumns.Amount, True), New C.SortColumn(C.EnumColumns.Serial)}
            ' Six rows, 300 300 200 200 100 100: page 2 of two rows is the two 200s.
            Dim Page As DataSet = D.GetDataTable(Cols, Filters, New SoftexDAO.RangeInfo(True, 3, 4), 0, ByAmount)
            ' The range 3..4 picks rows by position in the sorted order, which lands on both 200s.
            Assert.Equal({200D, 200D}, Page.Tables("d0").Rows.Cast(Of DataRow)().Select(Function(R) CDec(R("Amount"))).ToArray())
            ' RowNumber keeps the position in the whole result (3 and 4), not the position within
            ' the page.
            Assert.Equal({3L, 4L}, Page.Tables("d0").Rows.Cast(Of DataRow)().Select(Function(R) CLng(R("RowNumber"))).ToArray())
            ' Table "d1" carries the count of every matching row before paging, which is 6 and not
            ' the page size of 2.
            Assert.Equal(6, CInt(Page.Tables("d1").Rows(0)("RowsCount")))
            ' Unsorted pages are numbered by serial.
            Dim First As DataSet = D.GetDataTable(Cols, Filters, New SoftexDAO.RangeInfo(True, 1, 2))
            ' Without sort columns, rows 1..2 are the two lowest serials, which are the first
            ' cheques saved: 100 and 200.
            Assert.Equal({100D, 200D}, First.Tables("d0").Rows.Cast(Of DataRow)().Select(Function(R) CDec(R("Amount"))).ToArray())
            ' ResultsCount caps the rows at 4 of the six.
            Assert.Equal(4, D.GetDataTable(Cols, Filters, ResultsCount:=4).Tables("d0").Rows.Count)
            ' RandomResults changes only the order, so all six rows still come back.
            Assert.Equal(6, D.GetDataTable(Cols, Filters, RandomResults:=True).Tables("d0").Rows.Count)
            Dim Grouped As DataTable = D.GetDataTable(New List(Of C.EnumColumns) From {C.EnumColumns.Amount}, Filters,
                                                      GroupBy:=New List(Of C.EnumColumns) From {C.EnumColumns.Amount}).Tables("d0")
            ' Grouping on Amount folds the six rows into the three distinct amounts.
            Assert.Equal(3, Grouped.Rows.Count)
        End Using
    End Sub

    <Fact>
    Public Sub A_duplicate_key_is_reported_as_SavedBefore()
        Dim K As Integer = NewKey()
        Using D As New B(ConStr, DBName)
            Added(D.SaveData(0, "same " & K, "", "", "", "", "", "", 1, 1, 1))
            ' The second save repeats the first one's arguments, so it hits the same key; it
            ' reports SavedBefore instead of throwing, and no new code is given.
            Dim Again As SoftexDAO.SaveResult = D.SaveData(0, "same " & K, "", "", "", "", "", "", 1, 1, 1)
            Assert.Equal(SoftexDAO.Result.SavedBefore, Again.Result_)
            Assert.Equal(0, Again.NewCode)
        End Using
        ' The same through a stored procedure (AddRoute).
        Using R As New Routes_DAO(ConStr, DBName)
            Added(R.SaveData(0, "route " & K, 1, 0, "", 1, 1))
            ' Routes_DAO saves through a stored procedure, and a repeated route reports
            ' SavedBefore in the same way.
            Assert.Equal(SoftexDAO.Result.SavedBefore, R.SaveData(0, "route " & K, 1, 0, "", 1, 1).Result_)
        End Using
    End Sub

    <Fact>
    Public Sub Work_in_the_callers_transaction_is_rolled_back_or_committed_with_it()
        Dim K As Integer = NewKey()
        Using D As New B(ConStr, DBName), Cn As New SqlConnection(ConStr)
            Cn.Open()
            Dim Tr As SqlTransaction = Cn.BeginTransaction()
            ' Passing Tr makes SaveData run on Tr's connection instead of a connection of its own,
            ' so the insert stays uncommitted.
            Dim Gone As Integer = Added(D.SaveData(0, "gone " & K, "", "", "", "", "", "", 1, K, 1, Tr))
            ' Inside the transaction the row is seen on its connection.
            Assert.Equal(1, D.GetDataTable(New List(Of B.EnumColumns) From {B.EnumColumns.Serial}, New List(Of B.Criteria) From {
                                           New B.Criteria(B.EnumColumns.Serial, SoftexDAO.EnumDataType.Int, Gone, SoftexDAO.EnumOperation.Equal)}, DBTrans:=Tr).Tables("d0").Rows.Count)
            ' After rollback the insert is gone; LoadItem of a missing serial gives an item whose
            ' Serial is 0.
            Tr.Rollback()
            Assert.Equal(0, D.LoadItem(Gone).Serial)

            ' A new transaction starts on the same open connection, which the rollback left
            ' usable.
            Tr = Cn.BeginTransaction()
            Dim Kept As Integer = Added(D.SaveData(0, "kept " & K, "", "", "", "", "", "", 1, K, 1, Tr))
            Using R As New Routes_DAO(ConStr, DBName)
                ' A second DAO instance joins the same Tr, so both DAOs' writes are committed
                ' together.
                Dim Route As Integer = Added(R.SaveData(0, "route " & K, 1, 0, "", 1, 1, Tr))
                ' The delete runs inside Tr as well, so the route exists only within the
                ' transaction and is gone by the time it commits.
                Assert.Equal(Routes_DAO.EnumDeleteRoute.Success, R.DeleteItem(Route, Tr))
            End Using
            Tr.Commit()
            ' After the commit, a read without Tr sees the saved bank.
            Assert.Equal("kept " & K, D.LoadItem(Kept).Name)
        End Using
    End Sub

    <Fact>
    Public Sub UpdateDataTable_adds_changes_and_deletes_rows_in_one_transaction()
        Dim K As Integer = NewKey()
        Using D As New B(ConStr, DBName)
            Dim Changed As Integer = Added(D.SaveData(0, "changed " & K, "", "a", "", "", "", "", 1, K, 1))
            Dim Dropped As Integer = Added(D.SaveData(0, "dropped " & K, "", "a", "", "", "", "", 1, K, 1))
            Dim Cols As New List(Of B.EnumColumns) From {B.EnumColumns.Serial, B.EnumColumns.Name, B.EnumColumns.Accno, B.EnumColumns.Branch}
            Dim Filters As New List(Of B.Criteria) From {New B.Criteria(B.EnumColumns.Branch, SoftexDAO.EnumDataType.Int, K, SoftexDAO.EnumOperation.Equal)}
            ' The table comes from GetDataTable, so its rows start Unchanged and only the edits
            ' below mark rows to write.
            Dim Tbl As DataTable = D.GetDataTable(Cols, Filters).Tables("d0")
            ' Setting Accno marks this row Modified, so it becomes an update.
            Tbl.Select("Serial=" & Changed)(0)("Accno") = "b"
            ' Delete marks the row Deleted and does not drop it, so UpdateDataTable can still turn
            ' it into a delete.
            Tbl.Select("Serial=" & Dropped)(0).Delete()
            Dim NewRow As DataRow = Tbl.NewRow()
            ' Serial 0 is only a placeholder; after the insert UpdateDataTable writes the new
            ' serial back into the row.
            NewRow("Serial") = 0 : NewRow("Name") = "new " & K : NewRow("Accno") = "c" : NewRow("Branch") = K
            Tbl.Rows.Add(NewRow)
            ' The list names the columns to write, and the last argument is the key used to match
            ' updates and deletes.
            Assert.True(D.UpdateDataTable(Tbl, New List(Of B.EnumColumns) From {B.EnumColumns.Name, B.EnumColumns.Accno, B.EnumColumns.Branch}, B.EnumColumns.Serial))
            Assert.NotEqual(0, CInt(NewRow("Serial")))
            ' Sorting by Serial puts the older changed row before the new one, while the deleted
            ' row no longer appears.
            Dim Now_ As DataTable = D.GetDataTable(Cols, Filters, SortColumns:=New List(Of B.SortColumn) From {New B.SortColumn(B.EnumColumns.Serial)}).Tables("d0")
            Assert.Equal({"b", "c"}, Now_.Rows.Cast(Of DataRow)().Select(Function(R) CStr(R("Accno"))).ToArray())
            ' The serial written back into NewRow is the one actually stored.
            Assert.Equal(CInt(NewRow("Serial")), CInt(Now_.Rows(1)("Serial")))
            ' Keyed by Code, a deleted row is still the one removed.
            Dim Coded As Integer = Added(D.SaveData(0, "coded " & K, "", "a", "", "", "", "", 1, K, K))
            Dim ByCode As DataTable = D.GetDataTable(New List(Of B.EnumColumns) From {B.EnumColumns.Serial, B.EnumColumns.Code},
                                                     New List(Of B.Criteria) From {New B.Criteria(B.EnumColumns.Serial, SoftexDAO.EnumDataType.Int, Coded, SoftexDAO.EnumOperation.Equal)}).Tables("d0")
            ByCode.Rows(0).Delete()
            ' With Code as the key, the delete matches the row by its Code value, so the bank is
            ' removed even though Serial is not in the key.
            Assert.True(D.UpdateDataTable(ByCode, New List(Of B.EnumColumns) From {B.EnumColumns.Name}, B.EnumColumns.Code))
            Assert.Equal(0, D.LoadItem(Coded).Serial)
        End Using
    End Sub

    <Fact>
    Public Sub DeleteSomeItems_deletes_by_list_and_by_filters()
        Dim K As Integer = NewKey()
        Using D As New C(ConStr, DBName)
            Dim S() As Integer = ThreeCheques(D, K)
            ' The first overload deletes by a list of serials, and S(0) is the A cheque.
            Assert.True(D.DeleteSomeItems(New List(Of Integer) From {S(0)}))
            Assert.Equal("B,C", Found(D, K))
            ' The criteria overload deletes every row on bank K with an amount above 250, which is
            ' only C.
            Assert.True(D.DeleteSomeItems(New List(Of C.Criteria) From {Bank(K), New C.Criteria(C.EnumColumns.Amount, SoftexDAO.EnumDataType.Dec, 250D, SoftexDAO.EnumOperation.GreaterThan)}))
            Assert.Equal("B", Found(D, K))
            ' A variable passed as Nothing comes back as Nothing, so it can be passed again.
            Dim Tr As SqlTransaction = Nothing
            ' An empty list deletes nothing and still returns True.
            Assert.True(D.DeleteSomeItems(New List(Of Integer), Tr))
            Assert.True(D.DeleteSomeItems(New List(Of Integer) From {S(1)}, Tr))
            ' With A, B and C all deleted, Found returns the empty string.
            Assert.Equal("", Found(D, K))
        End Using
    End Sub

    <Fact>
    Public Sub Column_properties_read_the_loaded_row_and_write_one_column()
        Dim K As Integer = NewKey()
        Using D As New B(ConStr, DBName)
            Dim S As Integer = Added(D.SaveData(0, "bank " & K, "", "acc", "", "", "", "", 1, 1, 1))
            ' LoadItem fills the instance with row S, and the column property reads from it.
            D.LoadItem(S)
            Assert.Equal("acc", D.Accno(S))
            ' The setter writes just the Accno column of row S.
            D.Accno(S) = "acc2"
            Assert.Equal("acc2", D.Accno(S))
            ' Another bank read through the same instance gives its own value.
            Dim S2 As Integer = Added(D.SaveData(0, "bank2 " & K, "", "other", "", "", "", "", 1, 1, 1))
            ' Asking for S2 through the same instance gives S2's own value and not the one cached
            ' for S.
            Assert.Equal("other", D.Accno(S2))
            Using Fresh As New B(ConStr, DBName)
                ' A new instance reads the stored row, which confirms that the setter wrote to the
                ' database and left the other columns, such as Name, as they were.
                Assert.Equal("acc2", Fresh.LoadItem(S).Accno)
                Assert.Equal("bank " & K, Fresh.LoadItem(S).Name)
            End Using
            ' A set on an instance with nothing loaded caches nothing, so Name still reads the stored row.
            Using Unloaded As New B(ConStr, DBName) : Unloaded.Accno(S) = "acc3" : Assert.Equal("bank " & K, Unloaded.Name(S)) : End Using
        End Using
    End Sub

End Class
