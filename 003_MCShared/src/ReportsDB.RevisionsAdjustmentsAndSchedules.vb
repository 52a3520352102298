' Builds the DataTables behind revision, adjustment, schedule, event and station-activity reports,
' either through the SoftexDAO column and criteria lists or through SqlDataAdapter queries on a
' freshly opened connection. Each report method works on its own and shares no state; most catch
' any exception, log it and return Nothing, so callers must check for Nothing before binding. The
' two transaction-summary helpers are meant to be used in order: the shaping routine adds any
' missing maingroup, subgroup, name, qtyin and qtyout columns, and the merging routine reads
' exactly those columns.
Imports Telerik.Reporting
Imports SoftexEngine
Imports SoftexEngine.DataStructures
Imports RepGroup = SoftexEngine.DataStructures.ObjReportGroupVar
Imports RepGroupRange = SoftexEngine.DataStructures.ObjReportGroupRangeVar
Imports RepGrouping = SoftexEngine.ObjReportGrouping
Imports Enu = Telerik.Reporting.Enums
Imports SoftexDAO
Partial Public Class ReportsDB
    ''' <summary>
    ''' Adds only the columns that are missing, because DataColumnCollection.Item returns Nothing
    ''' for an unknown name. Existing columns keep their own type and default, so the routine can
    ''' run more than once on the same table.
    ''' </summary>
    Private Shared Sub Shape_GetTransSummaryReport_ReportColumns(ByVal _tbl As DataTable)
        With _tbl.Columns
            If IsNothing(.Item("maingroup")) Then .Add("maingroup", GetType(String)).DefaultValue = ""
            If IsNothing(.Item("subgroup")) Then .Add("subgroup", GetType(String)).DefaultValue = ""
            If IsNothing(.Item("name")) Then .Add("name", GetType(String)).DefaultValue = ""
            If IsNothing(.Item("qtyin")) Then .Add("qtyin", GetType(Decimal)).DefaultValue = 0
            If IsNothing(.Item("qtyout")) Then .Add("qtyout", GetType(Decimal)).DefaultValue = 0
        End With
    End Sub

    ''' <summary>
    ''' Merges rows that share the same maingroup, subgroup and name into one row whose qtyin and
    ''' qtyout are the group sums. For example, (A,B,X,in 2,out 0) and (A,B,X,in 3,out 1) become
    ''' (A,B,X,in 5,out 1).
    ''' </summary>
    Private Shared Function Format_TransSummaryReport_ToRemoveDuplications(ByVal TBL_ As DataTable) As DataTable
        ' The clone is taken before the GUID column is added, so the result has the caller's
        ' schema without GUID and with no rows.
        Dim ly_Resulttbl As DataTable = TBL_.Clone
        Dim ly_dup As String = " !!!~~!~~!!!! "

        ' This changes the caller's table: it gains a GUID column, so a second call on the same
        ' table fails when the column is added again and the error goes to the caller.
        TBL_.Columns.Add("GUID", GetType(String))
        Dim ly_newResultRow As DataRow
        Dim ly_LastRowBeforeAdjustment As DataRow
        For Each ly_currentRow As DataRow In TBL_.Rows
            ' The separator between the three parts keeps, for example, "ab"+"c" and "a"+"bc" from
            ' producing the same key.
            ly_currentRow.Item("GUID") = ly_currentRow.Item("maingroup") & ly_dup & ly_currentRow.Item("subgroup") & ly_dup & ly_currentRow.Item("name")
        Next
        TBL_.AcceptChanges()

        ' Each row of the unique table stands for one key, and the key is read from its column 0.
        For Each ly_currentRow As DataRow In Softex_Library_Variables_and_Routines.GetUniqueTable(TBL_, "GUID").Rows
            ly_newResultRow = ly_Resulttbl.NewRow
            With ly_newResultRow

                ' Single quotes are doubled so that a name such as O'Neil does not end the string
                ' literal in the Select and Compute filter.
                Dim ly_KeyFilter As String = "GUID='" & CStr(ly_currentRow(0)).Replace("'", "''") & "'"
                ' The non-summed columns are copied from the first matching row; within a group
                ' they are equal by construction of the key.
                ly_LastRowBeforeAdjustment = TBL_.Select(ly_KeyFilter)(0)

                .Item("maingroup") = ly_LastRowBeforeAdjustment.Item("maingroup")
                .Item("subgroup") = ly_LastRowBeforeAdjustment.Item("subgroup")
                .Item("name") = ly_LastRowBeforeAdjustment.Item("name")
                ' Compute sums over every row carrying this key, so the row count of the input
                ' does not matter to the totals.
                .Item("qtyin") = TBL_.Compute("sum(qtyin)", ly_KeyFilter)
                .Item("qtyout") = TBL_.Compute("sum(qtyout)", ly_KeyFilter)

            End With
            ly_Resulttbl.Rows.Add(ly_newResultRow)
        Next
        ly_Resulttbl.AcceptChanges()
        Return ly_Resulttbl

    End Function

    'Report
    Shared Function GetReviseMissingCodes_DocType_DataTable_Report(ByVal _DocType As SystemEnums.EnumDocTypes, ByVal _FromCode As Integer,
                                                                   ByVal _toCode As Integer) As DataTable
        ' A reversed range returns Nothing without touching the database, the same value that is
        ' returned on error.
        If _toCode < _FromCode Then Return Nothing
        Try
            ' The query is built from column and criteria lists: it keeps the given document type
            ' and codes from _FromCode to _toCode, and returns code, date, side code and store for
            ' each document found.
            Using ly_Dao As New Documents_DAO(GetConStr, StartupRoutines.DB.GetDBName)
                Dim ly_Columns As New List(Of Documents_DAO.EnumColumns) From {Documents_DAO.EnumColumns.Code, Documents_DAO.EnumColumns.Movedate, Documents_DAO.EnumColumns.Sidecode, Documents_DAO.EnumColumns.Store}
                Dim ly_Criterias As New List(Of Documents_DAO.Criteria) From {
                            New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Doctype, SoftexDAO.EnumDataType.Int, _DocType, SoftexDAO.EnumOperation.Equal),
                            New Documents_DAO.Criteria(Documents_DAO.EnumColumns.Code, SoftexDAO.EnumDataType.Int, New SoftexDAO.RangeInfo(True, _FromCode, _toCode), SoftexDAO.EnumOperation.Between)}
                ' Only the first table of the returned DataSet is used.
                Return ly_Dao.GetDataTable(ly_Columns, ly_Criterias).Tables(0)
            End Using
        Catch ex As Exception
            Dim ly_ErrStr As String = ex.ToString & " :: ReportsDB.GetReviseMissingCodes_DocType_DataTable_Report"
            LogError(ly_ErrStr)
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Lists the serial of every item whose code makes dbo.GetItemStringCodeHeadCount return more
    ''' than 1; no other column is returned.
    ''' </summary>
    Shared Function GetItemsWithDuplicatedCodes_RevisionReport_DataTable() As DataTable
        Using ly_Connection As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim ly_RetTbl As New DataTable("D")
                Using ly_Da As New SqlClient.SqlDataAdapter("select i.serial from items i where dbo.GetItemStringCodeHeadCount(i.code)>1", ly_Connection)
                    ly_Da.Fill(ly_RetTbl)
                End Using
                Return ly_RetTbl
            Catch ex As Exception
                Dim ly_ErrSTr As String = ex.ToString & " :: @ReportsDB.GetItemsWithDuplicatedCodes_RevisionReport_DataTable"
                LogError(ly_ErrSTr)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns client-linked general events whose date falls in the given month, for any year,
    ''' ordered by event date, together with the client's contact fields.
    ''' </summary>
    Shared Function GetGeneralEventsReport_WithclientsData(ByVal _Month As Integer, ByVal _ShowEventRemarks As Boolean) As DataTable
        Using ly_Connection As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The remarks column exists in the result only when _ShowEventRemarks is set, so
                ' report bindings must allow it to be absent.
                Using ly_Da As New SqlClient.SqlDataAdapter("select e.name as evname" &
                IIf(_ShowEventRemarks, ",e.remarks", "") &
                ",e.eventdate" &
                ",c.serial as client" &
                ",c.phone" &
                ",c.mobile" &
                ",c.email from GeneralEvents e inner join clients c on c.serial=e.EntityCode where e.entitytype=@entitytype and MONTH(dbo.gdate(e.eventdate))=@month order by e.eventdate", ly_Connection)
                    ' Because SQL MONTH yields 1 to 12, a _Month outside that range matches no
                    ' rows and gives an empty table.
                    With ly_Da.SelectCommand.Parameters
                        .AddWithValue("@entitytype", SystemEnums.EnumEntityType.Clients)
                        .AddWithValue("@month", _Month)
                    End With
                    Dim ly_RetTbl As New DataTable("d")
                    ly_Da.Fill(ly_RetTbl)
                    Return ly_RetTbl
                End Using
            Catch ex As Exception
                Dim ly_ErrStr As String = ex.ToString & " :: ReportsDB.GetGeneralEventsReport_WithclientsData"
                LogError(ly_ErrStr)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Sums station moves per active station (status 1) within the date range; stations with no
    ''' moves in the range are left out by the inner join.
    ''' </summary>
    Shared Function GetOuterStationsActivityReport(ByVal _StartDate As Integer, ByVal _EndDate As Integer, ByVal _ShowInvoices As Boolean, _ShowPaymentsColumn As Boolean, ByVal _ShowDiscountColumn As Boolean, ByVal _ShowReturnedColumn As Boolean, ByVal _ShowPreBalanceColumn As Boolean, ByVal _ShowStationName As Boolean, Optional ByVal _StationsCacheTable As DataTable = Nothing) As DataTable
        Dim ly_RetTbl As New DataTable("d")
        Using ly_Con As New SqlClient.SqlConnection(GetConStr)
            ' Each Show flag adds or drops one output column. PreBalance is the station balance at
            ' @startx-1, the integer date just before the range starts.
            Using ly_Com As New SqlClient.SqlCommand("Select s.serial" & IIf(_ShowPreBalanceColumn, ",dbo.GetStationBalanceOn(s.serial,(@startx-1)) as PreBalance", "") & IIf(_ShowInvoices, ",isnull(sum(sm.invoices),0) as invoices", "") & IIf(_ShowDiscountColumn, ",isnull(sum(sm.discount),0) as discount", "") & IIf(_ShowPaymentsColumn, ",isnull(sum(sm.payments),0) as payments", "") & IIf(_ShowReturnedColumn, ",isnull(sum(sm.returned),0) as returned", "") & " from stations s inner join stationmoves sm on s.serial=sm.station where s.status=1 and sm.movedate between @startx and @endx", ly_Con)
                With ly_Com.Parameters
                    .AddWithValue("@startx", _StartDate)
                    .AddWithValue("@endx", _EndDate)
                    ' The GROUP BY is appended after the parameters are added; this is safe
                    ' because the text is only run when Fill executes.
                    ly_Com.CommandText &= " group by s.serial"
                End With
                Using ly_Da As New SqlClient.SqlDataAdapter(ly_Com)
                    Try
                        ly_Da.Fill(ly_RetTbl)

                        ' The station name is looked up row by row from the cache table, which is
                        ' loaded once here if the caller passed none.
                        If _ShowStationName Then
                            If IsNothing(_StationsCacheTable) Then _StationsCacheTable = GetstationsTbl()
                            With ly_RetTbl.Columns
                                .Add("name", GetType(String))
                            End With
                            For Each ly_Dr As DataRow In ly_RetTbl.Rows
                                ly_Dr("name") = GetDataBySerial(CInt(ly_Dr("serial")), _StationsCacheTable, "name")
                            Next
                            ly_RetTbl.AcceptChanges()
                            ' Sorting sets only DefaultView; the rows in ly_RetTbl keep their
                            ' query order, so consumers must read through the view to see the
                            ' sorted order.
                            ly_RetTbl.DefaultView.Sort = "name"
                        End If

                    Catch ex As Exception
                        ' Errors during fill or name lookup go to ThrowError; if it returns, the
                        ' caller receives Nothing.
                        ThrowError(ex.ToString & " :: MC_Shared.ReportsDB.GetOuterStationsActivityReport")
                        Return Nothing
                    End Try
                End Using
            End Using
        End Using
        Return ly_RetTbl
    End Function

    ''' <summary>
    ''' Joins each adjustment header with its moves. A zero serial means all adjustments, and
    ''' ShowAll on the debit or credit filter leaves that move code unfiltered.
    ''' </summary>
    Shared Function GetAdjustmentsPrintReport_DataTable(ByVal _DateFilter As ObjRangeFilter, _AdjustmentSerial As Integer, ByVal DebitFilter As SystemEnums.EnumAdjustmentCodes, ByVal CreditFilter As SystemEnums.EnumAdjustmentCodes, _SerialFilter_AdustmentMainRecord As ObjRangeFilter) As DataTable
        Using ly_Connection As New SqlClient.SqlConnection(GetConStr)
            Try
                ' The first predicate is always present ("a.serial<>0" when no serial is given),
                ' so every optional clause can safely begin with " and". Date and move-code values
                ' are placed straight into the text, while the serial range uses parameters.
                Using ly_Da As New SqlClient.SqlDataAdapter("select m.coinrate,m.coin,m.cc,m.activity,a.movedate,a.serial as adjustmentserial,a.scode,a.movetext as adjmovetext,m.credit,m.creditmovecode,m.creditsidecode,m.debit,m.debitmovecode,m.debitsidecode,m.movetext from adjustments a inner join adjmoves m on a.serial=m.adjustment where " &
IIf(_AdjustmentSerial = 0, "a.serial<>0", "a.serial=" & _AdjustmentSerial) &
IIf(_DateFilter.Enabled, " and a.movedate between " & Convert.ToInt32(_DateFilter.FromValue) & " and " & Convert.ToInt32(_DateFilter.ToValue), "") &
IIf(DebitFilter <> SystemEnums.EnumAdjustmentCodes.ShowAll,
             " and m.debitmovecode=" & DebitFilter,
             ""
             ) &
IIf(CreditFilter <> SystemEnums.EnumAdjustmentCodes.ShowAll,
             " and m.creditmovecode=" & CreditFilter,
             ""
             ) &
IIf(_SerialFilter_AdustmentMainRecord.Enabled,
   " and a.serial between @serialfrom and @serialto",
   ""
   ) _
                                                     , ly_Connection)
                    ' The parameters are added only when their placeholders were put into the SQL
                    ' text, so the two always match.
                    If _SerialFilter_AdustmentMainRecord.Enabled Then
                        ly_Da.SelectCommand.Parameters.AddWithValue("@serialfrom", _SerialFilter_AdustmentMainRecord.FromValue)
                        ly_Da.SelectCommand.Parameters.AddWithValue("@serialto", _SerialFilter_AdustmentMainRecord.ToValue)
                    End If
                    Dim LY_tBl As New DataTable("d")
                    ly_Da.Fill(LY_tBl)
                    Return LY_tBl
                End Using
            Catch ex As Exception
                Dim ly_ErrStr As String = ex.ToString & " :: @ReportsDB.GetAdjustmentsPrintReport_DataTable"
                LogError(ly_ErrStr)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Returns the same columns as the filtered adjustments report, but for an explicit list of
    ''' adjustment serials, reading them in batches.
    ''' </summary>
    Shared Function GetAdjustmentsPrintReport_ByAdjustmentvouchersSerials_DataTable(ByVal VoucherSerials_ As List(Of Integer)) As DataTable
        Using ly_Connection As New SqlClient.SqlConnection(GetConStr)
            Try
                Dim ly_RetTbl As New DataTable("d")
                Dim ly_WhereCMD As String = "select m.coinrate,m.coin,m.cc,m.activity,a.movedate,a.serial as adjustmentserial,a.scode,a.movetext as adjmovetext,m.credit,m.creditmovecode,m.creditsidecode,m.debit,m.debitmovecode,m.debitsidecode,m.movetext from adjustments a inner join adjmoves m on a.serial=m.adjustment"
                Using ly_Da As New SqlClient.SqlDataAdapter("", ly_Connection)
                    ' Lists of up to 500 serials go in one IN query; longer lists are split so
                    ' that no single IN list grows with the input.
                    Const ly_BloadStep As Integer = 500
                    If VoucherSerials_.Count <= ly_BloadStep Then
                        Dim ly_Sb As New System.Text.StringBuilder(ly_WhereCMD)
                        Dim IsFirstSerial As Boolean = True
                        With ly_Sb
                            .Append(" where a.serial in (")
                            For Each ly_Serial As Integer In VoucherSerials_
                                If IsFirstSerial Then IsFirstSerial = False Else .Append(",")
                                .Append(ly_Serial)
                            Next
                            .Append(")")
                        End With
                        ly_Da.SelectCommand.CommandText = ly_Sb.ToString : ly_Sb.Length = 0
                        ly_Da.Fill(ly_RetTbl)
                    Else
                        Dim VoucherSerailsstepList As New List(Of Integer)
                        Dim Rowcount As Integer = 0
                        Dim RowTotalCount As Integer = VoucherSerials_.Count
                        For Each VoucherSerial As Integer In VoucherSerials_
                            Rowcount += 1
                            VoucherSerailsstepList.Add(VoucherSerial)
                            ' A batch is flushed when it exceeds 500 entries or at the last
                            ' serial. For example, 1200 serials give batches of 501, 501 and 198.
                            If Rowcount >= RowTotalCount OrElse VoucherSerailsstepList.Count > ly_BloadStep Then
                                Dim ly_Sb As New System.Text.StringBuilder(ly_WhereCMD)
                                Dim IsFirstSerial As Boolean = True
                                With ly_Sb
                                    .Append(" where a.serial in (")
                                    For Each ly_Serial As Integer In VoucherSerailsstepList
                                        If IsFirstSerial Then IsFirstSerial = False Else .Append(",")
                                        .Append(ly_Serial)
                                    Next
                                    .Append(")")
                                End With
                                ly_Da.SelectCommand.CommandText = ly_Sb.ToString : ly_Sb.Length = 0
                                ' Every Fill appends to the same table, so the result holds all
                                ' batches in input order with no de-duplication.
                                ly_Da.Fill(ly_RetTbl)
                                VoucherSerailsstepList.Clear()
                            End If
                        Next
                    End If
                End Using
                Return ly_RetTbl
            Catch ex As Exception
                Dim ly_ErrStr As String = ex.ToString & " :: @ReportsDB.GetAdjustmentsPrintReport_ByAdjustmentvouchersSerials_DataTable"
                LogError(ly_ErrStr)
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Serial, from time and to time are always returned, and each Show flag adds one column. The
    ''' date range is always applied, and each id filter is applied only when it is non-zero.
    ''' </summary>
    Shared Function GetSchedules_DataTable(ByVal _FromDate As Integer, ByVal _ToDate As Integer, ByVal _Worker As Integer, ByVal _Branch As Integer, ByVal _SalesMan As Integer, ByVal _Scode As Integer, ByVal _Resource As Integer, ByVal _ShowITemCode As Boolean, ByVal _ShowWorker As Boolean, ByVal _ShowBranch As Boolean, ByVal _ShowMoveText As Boolean, ByVal _ShowClient As Boolean, ByVal _ShowMoveDate As Boolean, ByVal _ShowResource As Boolean, ByVal _ShowSalesMan As Boolean, ByVal _ShowScode As Boolean, ByVal _ShowServerNow As Boolean, ByVal _ClientCode As Integer _
                                           , ByVal _ShowStatusColumn As Boolean, ByVal _ShowOperationRemarks As Boolean) As DataTable
        Try
            Using objDao As New Schedules_DAO(GetConStr, StartupRoutines.DB.GetDBName)
                'Columns
                Dim Columns As New List(Of Schedules_DAO.EnumColumns) From {
                    Schedules_DAO.EnumColumns.Serial,
                Schedules_DAO.EnumColumns.Fromtime,
                Schedules_DAO.EnumColumns.Totime}
                ' Column order in the result follows the order of these Add calls, not the order
                ' of the parameters.
                With Columns
                    If _ShowBranch Then .Add(Schedules_DAO.EnumColumns.Branch)
                    If _ShowClient Then .Add(Schedules_DAO.EnumColumns.Client)
                    If _ShowITemCode Then .Add(Schedules_DAO.EnumColumns.Itemcode)
                    If _ShowMoveDate Then .Add(Schedules_DAO.EnumColumns.Movedate)
                    If _ShowMoveText Then .Add(Schedules_DAO.EnumColumns.Movetext)
                    If _ShowResource Then .Add(Schedules_DAO.EnumColumns.Resource)
                    If _ShowWorker Then .Add(Schedules_DAO.EnumColumns.Worker)
                    If _ShowSalesMan Then .Add(Schedules_DAO.EnumColumns.SalesMan)
                    If _ShowScode Then .Add(Schedules_DAO.EnumColumns.Scode)
                    If _ShowServerNow Then .Add(Schedules_DAO.EnumColumns.Servernow)
                    If _ShowStatusColumn Then .Add(Schedules_DAO.EnumColumns.Status)
                    If _ShowOperationRemarks Then .Add(Schedules_DAO.EnumColumns.OperationRemarks)
                End With
                'Criteria
                Dim Criterias As New List(Of Schedules_DAO.Criteria) From {
                        New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Movedate, Schedules_DAO.EnumDataType.RangeValues, New Schedules_DAO.RangeInfo(True, _FromDate, _ToDate), Schedules_DAO.EnumOperation.Between)}
                With Criterias
                    ' Zero means "any" for every id filter, so an entity with id 0 cannot be
                    ' selected on its own.
                    If _Worker <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Worker, Schedules_DAO.EnumDataType.Int, _Worker, Schedules_DAO.EnumOperation.Equal))
                    If _Branch <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Branch, Schedules_DAO.EnumDataType.Int, _Branch, Schedules_DAO.EnumOperation.Equal))
                    If _SalesMan <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.SalesMan, Schedules_DAO.EnumDataType.Int, _SalesMan, Schedules_DAO.EnumOperation.Equal))
                    If _Scode <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Scode, Schedules_DAO.EnumDataType.Int, _Scode, Schedules_DAO.EnumOperation.Equal))
                    If _Resource <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Resource, Schedules_DAO.EnumDataType.Int, _Resource, Schedules_DAO.EnumOperation.Equal))
                    If _ClientCode <> 0 Then .Add(New Schedules_DAO.Criteria(Schedules_DAO.EnumColumns.Client, Schedules_DAO.EnumDataType.Int, _ClientCode, Schedules_DAO.EnumOperation.Equal))

                End With
                ' Only the first table of the DAO's DataSet is returned; errors are logged and
                ' give Nothing.
                Return objDao.GetDataTbl(Columns, Criterias).Tables(0)
            End Using
        Catch ex As Exception
            LogError(ex.ToString & " :: @ ReportsDB.GetSchedules_DataTable")
            Return Nothing
        End Try
    End Function

End Class
