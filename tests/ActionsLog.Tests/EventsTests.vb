Imports System.Data.SqlClient
Imports SoftexEngine
Imports Xunit

''' <summary>Recording events (GlobalFunctions.AddNewEvent / MoveEvent through BusinessLogic).</summary>
<Collection("Lang")>
Public Class EventsTests

    Private Shared Function ChartTable() As DataTable
        ' Two rows, so Rows(1) is "Branch" and a whole-table snapshot has two rows.
        Dim Tbl As New DataTable("Chart")
        Tbl.Columns.Add("serial", GetType(Integer))
        Tbl.Columns.Add("name", GetType(String))
        Tbl.Rows.Add(1, "Head office")
        Tbl.Rows.Add(2, "Branch")
        Return Tbl
    End Function

    <Fact>
    Public Sub AddNewEvent_keeps_the_row_snapshot_and_details_and_MoveEvent_rekeys_it()
        Dim Side As Integer = NewSide()
        Using A As New Actions_MarketControl(NewDB(), 7, "tester")
            Dim Details As New List(Of Pairs) From {New Pairs With {.KeyName = "Name", .KeyValue = "Branch"}}
            ' Side gives a fresh filter key, 55 is the transid, and only one row of the table goes
            ' in as a DataRow snapshot.
            A.AddNewEvent(Actions_MarketControl.EnumActions.OrgChart_AddChart, "chart added", Side, 55, ChartTable.Rows(1), GlobalFunctions.EnumRawDataType.DataRow, Details)

            Dim Ev As DataRow = EventsOf(Side).Rows.Cast(Of DataRow).Single
            Assert.Equal(CInt(Actions_MarketControl.EnumActions.OrgChart_AddChart), CInt(Ev("ActionType")))
            Assert.Equal(7, CInt(Ev("scode")))
            Assert.Equal(55, CInt(Ev("transid")))
            Assert.Equal("chart added", CStr(Ev("Description")))
            ' The DataRow raw-data type is stored as 0.
            Assert.Equal(0, CInt(Ev("RawDataType")))
            ' The DataRow is kept as a one-row table of its own.
            Dim Snapshot As DataTable = CType(CType(Deserialize(Ev("RawData")), RawDataClass).obj, DataTable)
            Assert.Equal(1, Snapshot.Rows.Count)
            Assert.Equal("Branch", CStr(Snapshot.Rows(0)("name")))
            ' Details come back as a PairsList whose Pair list holds the single pair passed in.
            Dim Kept As Softex_Library_Variables_and_Routines.PairsList = CType(Deserialize(Ev("Details")), Softex_Library_Variables_and_Routines.PairsList)
            Assert.Equal("Name=Branch", Kept.Pair.Single.KeyName & "=" & Kept.Pair.Single.KeyValue)

            ' Moves this type's events from Side (second argument) to Side + 1 (first argument)
            ' and keeps the event's Serial.
            A.MoveEvent(Side + 1, Side, Actions_MarketControl.EnumActions.OrgChart_AddChart)
            Assert.Equal(0, EventsOf(Side).Rows.Count)
            Assert.Equal(CInt(Ev("Serial")), CInt(EventsOf(Side + 1).Rows(0)("Serial")))
        End Using
    End Sub

    <Fact>
    Public Sub An_event_without_snapshot_or_details_keeps_NULLs_and_a_later_call_does_not_reuse_earlier_bytes()
        Dim Side As Integer = NewSide()
        Initilization.Initialize_EventsLog(NewDB(), 3, "u", Nothing)
        ' The first call stores a two-row table and one details pair.
        GlobalFunctions.AddNewEvent(1, "with", Side, 0, ChartTable, GlobalFunctions.EnumRawDataType.DataTable, New List(Of Pairs) From {New Pairs With {.KeyName = "k"}})
        ' The second call has neither; NULLs here show it wrote none of the first call's
        ' serialized bytes.
        GlobalFunctions.AddNewEvent(1, "without", Side, 0, Nothing, GlobalFunctions.EnumRawDataType.DataTable, Nothing)
        Dim Evs As DataTable = EventsOf(Side)
        Assert.Equal(2, CType(CType(Deserialize(Evs.Rows(0)("RawData")), RawDataClass).obj, DataTable).Rows.Count)
        Assert.True(IsDBNull(Evs.Rows(1)("RawData")))
        Assert.True(IsDBNull(Evs.Rows(1)("Details")))
    End Sub

    <Fact>
    Public Sub In_the_callers_transaction_the_event_goes_with_the_transaction()
        Dim Side As Integer = NewSide()
        Initilization.Initialize_EventsLog(NewDB(), 3, "u", Nothing)
        Using Conn As New SqlConnection(ConStr())
            Conn.Open()
            Dim Trans As SqlTransaction = Conn.BeginTransaction()
            ' Committed on the caller's transaction, so it stays.
            GlobalFunctions.AddNewEvent(1, "kept", Side, 0, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing, Trans)
            Trans.Commit()
            Trans = Conn.BeginTransaction()
            ' Written and then moved to Side + 1 inside a transaction that is rolled back below,
            ' so both steps are undone together.
            GlobalFunctions.AddNewEvent(1, "undone", Side, 0, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing, Trans)
            ' MoveEvent returns True when the move succeeds on the given transaction.
            Assert.True(GlobalFunctions.MoveEvent(Side + 1, Side, 1, Trans))
            Trans.Rollback()
        End Using
        Assert.Equal({"kept"}, EventsOf(Side).Rows.Cast(Of DataRow).Select(Function(r) CStr(r("Description"))).ToArray)
        Assert.Equal(0, EventsOf(Side + 1).Rows.Count)
    End Sub

    <Fact>
    Public Sub A_failed_save_is_logged_without_a_transaction_and_thrown_with_one()
        Dim Bad As SoftexSQLDB = NewDB()
        Bad.DatabaseName = "NoSuchDatabase_" & NewSide()
        ' "host,port" syntax pointing at port 1 on the loopback address, so opening the connection
        ' fails.
        Bad.ServerName = "127.0.0.1,1"
        Initilization.Initialize_EventsLog(Bad, 3, "u", Nothing)
        ' Remembers how long the error log already is (0 when it doesn't exist), so only text
        ' appended by the failing call is searched.
        Dim Before As Long = If(IO.File.Exists(ErrorLogFile), New IO.FileInfo(ErrorLogFile).Length, 0)
        ' Without a transaction the failure is written to the error log and doesn't reach the
        ' caller.
        GlobalFunctions.AddNewEvent(1, "lost", NewSide(), 0, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing)
        Assert.Contains("ActionsLog.AddNewEvent", IO.File.ReadAllText(ErrorLogFile).Substring(CInt(Before)))
        ' Without a transaction a failing MoveEvent reports False instead of throwing.
        Assert.False(GlobalFunctions.MoveEvent(1, 2, 1))

        ' A working database is registered again, so the next failure comes from the transaction
        ' alone.
        Initilization.Initialize_EventsLog(NewDB(), 3, "u", Nothing)
        Using Conn As New SqlConnection(ConStr())
            Conn.Open()
            Dim Trans As SqlTransaction = Conn.BeginTransaction()
            ' After Rollback the transaction can no longer be used, and AddNewEvent on it lets the
            ' exception reach the caller.
            Trans.Rollback()
            Assert.ThrowsAny(Of Exception)(Sub() GlobalFunctions.AddNewEvent(1, "lost", 1, 0, Nothing, GlobalFunctions.EnumRawDataType.DataRow, Nothing, Trans))
        End Using
    End Sub

End Class
