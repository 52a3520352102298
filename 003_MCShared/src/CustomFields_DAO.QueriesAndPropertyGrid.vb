Imports System.Text
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Partial Public Class CustomFields_DAO

#Region ":: Public Functions"

    ''' <summary>
    ''' Returns a new CustomFieldInfo for Serial with every non-null column copied; a column that is
    ''' DBNull keeps the CustomFieldInfo default (0, "" or the default Date). When no row matches,
    ''' the result is an empty object whose Serial stays 0, and when the query throws the result is
    ''' Nothing. In both cases, with UpdateInternalObj True, that result still replaces DataObj.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As CustomFieldInfo

        Dim tmp As New CustomFieldInfo

        Using TmpConn As New SqlClient.SqlConnection(ConStr)
            ' Only Serial is sent as a parameter; the column list is "*", so each column is then
            ' read by the name GetColumnName returns for it.
            Using cmd As New SqlClient.SqlCommand("select * from [" & "CustomFields" & "] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", TmpConn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try

                    TmpConn.Open()

                    Dim _Reader As SqlClient.SqlDataReader = cmd.ExecuteReader()

                    If _Reader.Read Then
                        ' Serial is copied only after Read succeeds, which is what leaves a
                        ' missing row recognisable as Serial 0.
                        tmp.Serial = Serial

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Entitytype))) Then _
                        tmp.Entitytype = CInt(_Reader(GetColumnName(EnumColumns.Entitytype)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Sidecode))) Then _
                        tmp.Sidecode = CInt(_Reader(GetColumnName(EnumColumns.Sidecode)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Fieldname))) Then _
                        tmp.Fieldname = CStr(_Reader(GetColumnName(EnumColumns.Fieldname)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Fieldvalue))) Then _
                        tmp.Fieldvalue = CStr(_Reader(GetColumnName(EnumColumns.Fieldvalue)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Datatype))) Then _
                        tmp.Datatype = CInt(_Reader(GetColumnName(EnumColumns.Datatype)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Scode))) Then _
                        tmp.Scode = CInt(_Reader(GetColumnName(EnumColumns.Scode)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Servernow))) Then _
                        tmp.Servernow = CDate(_Reader(GetColumnName(EnumColumns.Servernow)))

                        If Not IsDBNull(_Reader(GetColumnName(EnumColumns.Customfield))) Then _
                        tmp.Customfield = CInt(_Reader(GetColumnName(EnumColumns.Customfield)))


                    End If

                    _Reader.Close()
                    _Reader = Nothing

                    TmpConn.Close()

                Catch ex As Exception
                    ' Any failure while opening, reading or converting a column lands here and is
                    ' logged under this method's tag.
                    LogError(ex, " :: CustomFields.LoadItem")
                    tmp = Nothing
                End Try
            End Using
        End Using

        ' The indexed property getters call LoadItem with the default True, so each cache miss in
        ' a getter replaces the cached row with this result.
        If UpdateInternalObj Then DataObj = tmp

        Return tmp

    End Function


    Public Function SaveData(ByVal Serial As Integer, ByVal Entitytype As Integer, ByVal Sidecode As Integer, ByVal Fieldname As String, ByVal Fieldvalue As String, ByVal Datatype As Integer, ByVal Scode As Integer, ByVal Customfield As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult

        Dim tmpRes As New SaveResult

        Dim DBcon As SqlClient.SqlConnection = Nothing
        ' InternaConnection is True when the connection belongs to the caller's transaction; in
        ' that case this method neither opens, closes nor disposes it.
        Dim InternaConnection As Boolean = False

        If IsNothing(DBTrans) Then
            DBcon = New SqlClient.SqlConnection(ConStr)
        Else
            DBcon = DBTrans.Connection
            InternaConnection = True
        End If

        Using CMD As New SqlClient.SqlCommand("AddCustomField", DBcon)

            CMD.CommandType = CommandType.StoredProcedure

            With CMD.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Entitytype), Entitytype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fieldname), Fieldname)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fieldvalue), Fieldvalue)
                .AddWithValue("@" & GetColumnName(EnumColumns.Datatype), Datatype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Customfield), Customfield)

                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            ' A command on a connection with a pending local transaction must be enlisted in it,
            ' so the caller's transaction is attached before execution.
            If InternaConnection Then _
            CMD.Transaction = DBTrans


            Try

                If Not InternaConnection Then DBcon.Open()


                CMD.ExecuteNonQuery()

                ' Only a new row takes its identity from @newcode; a nonzero Serial is returned
                ' unchanged. Example: SaveData(0, …) whose procedure sets @newcode to 57 reports
                ' serial 57, while SaveData(12, …) reports 12.
                If Serial = 0 Then Serial = CMD.Parameters("@newcode").Value

                If Not InternaConnection Then DBcon.Close()

                tmpRes.Finish(Serial, Result.Success, "")

            Catch ex As SqlClient.SqlException
                ' SQL errors are split by number: 2601 becomes SavedBefore and any other number
                ' Error_, both with serial 0.
                LogError(ex, " ::CustomFields.SaveData")
                If ex.Number = 2601 Then 'Cannot insert duplicate key row
                    tmpRes.Finish(0, Result.SavedBefore, "")
                Else
                    tmpRes.Finish(0, Result.Error_, "")
                End If

            Catch ex As Exception
                ' Non-SQL failures, such as a @newcode value that cannot be converted to Integer,
                ' are reported as Error_ in the same way.
                LogError(ex, " ::CustomFields.SaveData")
                tmpRes.Finish(0, Result.Error_, "")

            Finally
                ' Only a connection this method created is disposed; the command itself is
                ' disposed by the enclosing Using.
                If Not InternaConnection Then DBcon.Dispose()

            End Try

        End Using

        Return tmpRes

    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial on its own connection or inside the caller's
    ''' transaction. The number of affected rows is not checked, so a Serial with no row still
    ''' returns Success. Outside a transaction a failure is logged and returned as Error_; inside
    ''' one it is logged and a new plain Exception is thrown so the caller's batch stops.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteCustomField

        ' A new EnumDeleteCustomField starts as Error_, its member with value 0, so only a
        ' completed ExecuteNonQuery turns the result into Success.
        Dim tmpRes As New EnumDeleteCustomField

        Dim Con As SqlClient.SqlConnection = Nothing
        Dim InternalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InternalTrans = True
        End If

        Using cmd As New SqlClient.SqlCommand("DELETE FROM CustomFields WHERE Serial=@Serial", Con)
            cmd.CommandType = CommandType.Text

            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                ' With a caller's transaction the connection is already open and the command has
                ' to join that transaction; otherwise the method opens its own connection.
                If InternalTrans Then
                    cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If

                cmd.ExecuteNonQuery()

                If Not InternalTrans Then Con.Close()

                tmpRes = CustomFields_DAO.EnumDeleteCustomField.Success

            Catch ex As Exception

                LogError(ex, " ::CustomFields.DeleteItem")
                If InternalTrans Then Throw New Exception()
                tmpRes = CustomFields_DAO.EnumDeleteCustomField.Error_

            Finally
                ' Disposal is limited to a connection created here, since a transaction's
                ' connection still belongs to its caller.
                If Not InternalTrans Then Con.Dispose()
            End Try
        End Using

        Return tmpRes

    End Function

    ''' <summary>
    ''' Deletes all the Serials atomically. Without a caller's transaction it opens its own, and
    ''' because DBTrans is ByRef the caller's variable holds it during the call; it is set back to
    ''' Nothing once finished. An empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean


        Dim tmpRes As Boolean = False
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim InternalTrans As Boolean = False

        ' InternalTrans stays False even though this method later begins a transaction on Con; the
        ' flag only records whether the transaction came from the caller.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            InternalTrans = True
        End If

        Try

            If Not InternalTrans Then
                Con.Open()
                ' The new transaction goes into the ByRef DBTrans, so each DeleteItem call below
                ' receives it and runs as a transactional delete that throws on failure.
                DBTrans = Con.BeginTransaction
            End If

            For Each Serial As Integer In Serials

                ' A failed delete, whether thrown by DeleteItem or reported through its result,
                ' leaves the loop at once and reaches the Catch, so no later Serial is attempted.
                ' Example: with Serials {4, 9, 11} and this method's own transaction, a failure on
                ' 9 rolls back the delete of 4 and 11 is never sent.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteCustomField.Success Then Throw New Exception()

            Next

            If Not InternalTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If

            tmpRes = True

        Catch ex As Exception
            LogError(ex, " ::CustomFields.DeleteSomeItems")
            tmpRes = False
            ' Inside a caller's transaction nothing is rolled back here; a new Exception is thrown
            ' and the rollback is left to the owner of the transaction.
            If InternalTrans Then Throw New Exception()
            ' Rolls back the transaction this method began, then clears the caller-visible
            ' variable and disposes the connection.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Con.Dispose()

        End Try

        Return tmpRes

    End Function

    ''' <summary>
    ''' Finds the Serial of every row that matches Filters, together with the Serial&lt;&gt;0
    ''' condition GetDataTable always adds, and deletes those rows through the list overload,
    ''' passing DBTrans along.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim tmpRes As Boolean = False

        Dim RetCols As New List(Of EnumColumns)

        RetCols.Add(EnumColumns.Serial)
        Dim tmpIDsList As New List(Of Integer)

        ' Passing DBTrans makes the select run on the transaction's connection, so it sees changes
        ' already made inside that transaction.
        Dim Ds As DataSet = GetDataTable(RetCols, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet with no tables when its query fails outside a
        ' transaction, so zero tables counts as failure; a query that matches nothing gives an
        ' empty table, an empty list and a True result.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows

            ' Each value of the Serial column is converted implicitly to Integer as it is added.
            tmpIDsList.Add(Row(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(tmpIDsList, DBTrans) Then
            tmpRes = True
        End If

        Return tmpRes

    End Function

    ''' <summary>
    ''' Builds one SQL batch from the requested columns, filters, grouping and sort, and fills a
    ''' DataSet whose tables are renamed d0, d1 and so on. Without paging it is a single select with
    ''' optional top and order by. With RowNumber enabled the select becomes a common table
    ''' expression tbl that numbers rows with Row_number, and the batch returns two tables: d0 with
    ''' the rows whose RowNumber lies between FromValue and ToValue, and d1 with RowsCount, the
    ''' count of all filtered rows before paging. Rows with Serial 0 are excluded in both shapes.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim SQLStr As New Text.StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)

        Dim WithPaging As Boolean = False

        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then WithPaging = True
        End If

        Dim tmp As StringBuilder = SQLStr
        If WithPaging Then
            tmp.Append("with tbl as (select ")
        Else
            tmp.Append("select ")
            ' In the paging branch top is not placed here but on the outer select of tbl, so it
            ' limits the page and not the count.
            If ResultsCount > 0 Then tmp.Append(" top ").Append(ResultsCount).Append(" ")
        End If

        For Each col As EnumColumns In Cols
            ' Every column is followed by a comma: with paging that comma separates the last
            ' column from Row_number, and without paging it is removed after the loop.
            tmp.Append(GetColumnName(col)).Append(",")
        Next

        If WithPaging Then
            tmp.Append("Row_number() over ( order by ")
            Dim IsSortColBuilt As Boolean = True

            If Not IsNothing(SortColumns) Then

                If SortColumns.Count > 0 Then

                    ' GetSortQuery returns text such as " order by [Fieldname] desc", and
                    ' Substring drops its leading " order by " so only the key list goes inside
                    ' over( order by …). In paging, RandomResults takes effect only here, when
                    ' SortColumns is non-empty, and then adds newid() after the listed keys.
                    tmp.Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))

                Else
                    IsSortColBuilt = False

                End If

            Else
                IsSortColBuilt = False

            End If

            If Not IsSortColBuilt Then
                ' EnumColumns contains Serial, so this loop finds it, and the Cols(0) fallback below
                ' is reached only when a group by leaves serial out.
                Dim tmpArray() As String = System.Enum.GetNames(GetType(EnumColumns))

                For i As Integer = 0 To tmpArray.Length - 1

                    If tmpArray(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                        tmp.Append("serial")
                        IsSortColBuilt = True
                        Exit For
                    End If
                Next


                If Not IsSortColBuilt Then
                    ' Cols must then hold at least one column, because its first entry becomes the
                    ' numbering order.
                    tmp.Append(GetColumnName(Cols(0)))
                End If

            End If

            ' The alias RowNumber is what the outer select filters and orders by.
            tmp.Append(") as 'RowNumber'")

        Else
            ' Removes the comma left after the last column when no Row_number follows it.
            tmp.Remove(tmp.Length - 1, 1)
        End If


        ' The fixed condition Serial<>0 always opens the where clause, so every criterion from
        ' Getfilters begins with its own joiner, normally " and ", and no row with Serial 0 is
        ' returned.
        tmp.Append(" From [CustomFields]").Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
        ' Getfilters appends the condition text and adds to PList every parameter that text names;
        ' both end up in the same command below.
        tmp.Append(Getfilters(Filters, PList))

        If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then

            tmp.Append(" Group by ")

            For Each GCol As EnumColumns In GroupBy

                tmp.Append(GetColumnName(GCol)).Append(",")
            Next

            ' Drops the comma after the last grouping column. With paging the group by sits inside
            ' tbl, so both the numbering and the count work on grouped rows.
            tmp.Remove(tmp.Length - 1, 1)
        End If

        If Not WithPaging Then
            ' Outside paging the order by, possibly an empty string, comes last, after any group
            ' by.
            tmp.Append(GetSortQuery(SortColumns, RandomResults))
        Else
            tmp.Append(")select ")

            ' Snapshot of the text so far, "with tbl as (select … )select ", reused below so the
            ' second statement starts with the same definition of tbl.
            Dim SQlNoPaging As String = tmp.ToString

            If ResultsCount > 0 Then tmp.Append(" top ").Append(ResultsCount)

            tmp.Append(" * from tbl")

            ' FromValue and ToValue are written as literals, and between includes both ends.
            ' Example: FromValue 11 and ToValue 20 give the eleventh to the twentieth row in
            ' numbering order.
            If RowNumber.Enable Then _
            tmp.Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)

            tmp.Append(" order by RowNumber")
            ' The second statement repeats the table expression and selects count(*), so Fill
            ' produces a second table. Example for Cols {Serial, Fieldname}, no filters, no sort
            ' and rows 1 to 10: "with tbl as (select Serial,Fieldname,Row_number() over ( order by
            ' serial) as 'RowNumber' From [CustomFields] where Serial<>0 )select  * from tbl where
            ' RowNumber between 1 and 10 order by RowNumber;with tbl as (… )select  count(*) as
            ' RowsCount from tbl".
            tmp.Append(";").Append(SQlNoPaging).Append(" count(*) as RowsCount from tbl")

            SQlNoPaging = Nothing
        End If

        tmp = Nothing


        Dim Data As New DataSet("D")

        Dim DBcon As SqlClient.SqlConnection = Nothing
        ' With a caller's transaction the command runs on that transaction's connection, which is
        ' already open; otherwise a new connection is created but not opened here.
        If IsNothing(DBTrans) Then
            DBcon = New SqlClient.SqlConnection(ConStr)
        Else
            DBcon = DBTrans.Connection
        End If

        Using cmd As New SqlClient.SqlCommand(SQLStr.ToString, DBcon)

            SQLStr = Nothing

            If PList.Count > 0 Then
                For Each param As SqlClient.SqlParameter In PList
                    cmd.Parameters.Add(param)
                Next

                PList.Clear()
            End If

            PList = Nothing

            If Not IsNothing(DBTrans) Then
                cmd.Transaction = DBTrans
            End If

            ' SqlDataAdapter.Fill opens a closed connection itself and closes it again afterwards,
            ' and leaves an already open one open, so both connection cases work without an
            ' explicit Open.
            Using Adp As New SqlClient.SqlDataAdapter(cmd)
                Try

                    Adp.Fill(Data)

                    ' Tables are renamed d0, d1 … so callers can find them by name; with paging d0
                    ' is the page and d1 the row count.
                    For i As Integer = 0 To Data.Tables.Count - 1
                        Data.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    LogError(ex, " ::CustomFields.GetDataTable")
                    ' Inside a caller's transaction the error is thrown again with its full text
                    ' as the message; outside one it is only logged and the DataSet is returned as
                    ' filled so far, possibly with no tables.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using

        End Using


        Return Data

    End Function

    ''' <summary>
    ''' Writes the pending changes of Tablex to CustomFields in one transaction, the caller's or its
    ''' own: Added rows are inserted and receive their new identity in the Serial column, Modified
    ''' rows are updated by PrimaryColumn, Deleted rows are removed through DeleteItem, and other
    ''' rows are skipped. Only the columns in Columns are written, and Tablex must hold each of
    ''' them, PrimaryColumn and, for added or deleted rows, Serial. AcceptChanges is not called, so
    ''' the rows keep their states after the method returns.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean


        Dim strInsert As New StringBuilder("Insert Into CustomFields (")
        Dim strUpdate As New StringBuilder("Update CustomFields set ")
        Dim ValueStr As New StringBuilder


        For Each col As EnumColumns In Columns

            strInsert.Append("[").Append(GetColumnName(col)).Append("]").Append(",")

            ' A nonzero Length counts as True, so a comma precedes every value name except the
            ' first.
            If ValueStr.Length Then ValueStr.Append(",")
            ValueStr.Append("@").Append(GetColumnName(col))

            strUpdate.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")

        Next


        strInsert.Remove(strInsert.Length - 1, 1)
        ' Example for Columns {Fieldname, Fieldvalue}: "Insert Into CustomFields
        ' ([Fieldname],[Fieldvalue]) values (@Fieldname,@Fieldvalue); set @newcode=@@identity".
        ' @@identity is the last identity value generated in the session, returned through the
        ' output parameter.
        strInsert.Append(") values (").Append(ValueStr.ToString).Append("); set @newcode=@@identity")
        ValueStr = Nothing

        strUpdate.Remove(strUpdate.Length - 1, 1)
        ' Example for the same columns with PrimaryColumn Serial: "Update CustomFields set
        ' Fieldname=@Fieldname,Fieldvalue=@Fieldvalue where Serial=@Serial".
        strUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))


        Dim DBcon As SqlClient.SqlConnection = Nothing
        Dim InternaConnection As Boolean = False

        If IsNothing(DBTrans) Then
            DBcon = New SqlClient.SqlConnection(ConStr)
        Else
            DBcon = DBTrans.Connection
            InternaConnection = True
        End If

        Using CMD As New SqlClient.SqlCommand("", DBcon)
            Try
                If Not InternaConnection Then

                    DBcon.Open()
                    ' Without a caller's transaction one is begun here and placed in the ByRef
                    ' DBTrans, so every insert, update and delete below belongs to it and commits
                    ' or rolls back together.
                    DBTrans = DBcon.BeginTransaction
                End If

                CMD.Transaction = DBTrans

                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified

                            If Row.RowState = DataRowState.Added Then
                                CMD.CommandText = strInsert.ToString
                            Else
                                CMD.CommandText = strUpdate.ToString
                            End If

                            With CMD.Parameters
                                ' The single command is reused for every row, so its parameters
                                ' are cleared first and rebuilt from the row's current values.
                                .Clear()

                                For Each col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(col), Row(GetColumnName(col)))
                                Next

                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key parameter is added only for updates; inserts carry
                                    ' the output parameter instead.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If

                            End With

                            CMD.ExecuteNonQuery()

                            If Row.RowState = DataRowState.Added Then
                                ' The new identity is written into the Serial column, whatever
                                ' PrimaryColumn is.
                                Row(GetColumnName(EnumColumns.Serial)) = CMD.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted

                            ' A deleted row only exposes its original values, so its Serial is
                            ' read from DataRowVersion.Original. DeleteItem runs in the same
                            ' transaction and throws on failure, which sends control to the Catch
                            ' below.
                            DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)

                    End Select
                Next

                ' Only a transaction begun here is committed and cleared; a caller's transaction
                ' stays open for the caller.
                If Not InternaConnection Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    DBcon.Close()
                End If

                Return True

            Catch ex As Exception
                LogError(ex, " ::CustomFields.UpdateDataTable")
                ' Inside a caller's transaction the failure is rethrown as a new Exception and
                ' nothing is rolled back; otherwise this method's own transaction is rolled back
                ' and False returned.
                If InternaConnection Then Throw New Exception()
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                DBcon.Dispose()

                Return False
            End Try
        End Using
    End Function


    ''' <summary>
    ''' Runs GetDataTable without a transaction and without random ordering, then turns each row of
    ''' the first table into a CustomFieldInfo, copying only the columns listed in Cols; the other
    ''' fields keep their defaults. With paging enabled the first table is the page and the
    ''' row-count table is ignored. Any failure, including a DataSet with no tables after a failed
    ''' query, is logged and returns Nothing instead of a partial list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of CustomFieldInfo)
        Dim tmpResult As New List(Of CustomFieldInfo)

        Dim ItemObj As CustomFieldInfo

        Try
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                ItemObj = New CustomFieldInfo
                For Each col As EnumColumns In Cols

                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Serial = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Entitytype
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Entitytype = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Sidecode
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Sidecode = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Fieldname
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Fieldname = CStr(Row(GetColumnName(col)))
                        Case EnumColumns.Fieldvalue
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Fieldvalue = CStr(Row(GetColumnName(col)))
                        Case EnumColumns.Datatype
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Datatype = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Scode = CInt(Row(GetColumnName(col)))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Servernow = CDate(Row(GetColumnName(col)))
                        Case EnumColumns.Customfield
                            If Not IsDBNull(Row(GetColumnName(col))) Then ItemObj.Customfield = CInt(Row(GetColumnName(col)))
                    End Select
                Next

                tmpResult.Add(ItemObj)

            Next
        Catch ex As Exception
            LogError(ex, " :: CustomFields.GetListDataObj")
            tmpResult = Nothing
        End Try
        Return tmpResult
    End Function

    ''' <summary>
    ''' Builds a CustomFieldInfo from the given values without touching the database or DataObj.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Entitytype As Integer, ByVal Sidecode As Integer, ByVal Fieldname As String, ByVal Fieldvalue As String, ByVal Datatype As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Customfield As Integer) As CustomFieldInfo
        Dim TmpRes As New CustomFieldInfo

        With TmpRes
            .Serial = Serial
            .Entitytype = Entitytype
            .Sidecode = Sidecode
            .Fieldname = Fieldname
            .Fieldvalue = Fieldvalue
            .Datatype = Datatype
            .Scode = Scode
            .Servernow = Servernow
            .Customfield = Customfield
        End With

        Return TmpRes
    End Function


#End Region

#Region ":: Private Functions"


    ''' <summary>
    ''' Maps each EnumColumns member to the name used in SQL text, DataRow access and parameter
    ''' names; NoColumnName maps to "" so a criterion can carry no column.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String

        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Entitytype
                Return "Entitytype"
            Case EnumColumns.Sidecode
                Return "Sidecode"
            Case EnumColumns.Fieldname
                Return "Fieldname"
            Case EnumColumns.Fieldvalue
                Return "Fieldvalue"
            Case EnumColumns.Datatype
                Return "Datatype"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Customfield
                Return "Customfield"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                ' Any other value returns its enum name as text.
                Return Col.ToString
        End Select

    End Function

    ''' <summary>
    ''' Example: SortCols [Fieldname ascending, Serial descending] give " order by
    ''' [Fieldname],[Serial] desc", and with RandomResults " order by [Fieldname],[Serial]
    ''' desc,newid()". RandomResults alone gives " order by newid() ", and neither gives "", which
    ''' GetDataTable appends without effect.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim tmp As New Text.StringBuilder

        With tmp

            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")

                For Each SC As SortColumn In SortCols

                    .Append("[").Append(GetColumnName(SC.Column)).Append("]").Append(IIf(SC.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort key.
                .Remove(.Length - 1, 1)
            End If


            If RandomResults Then

                ' Non-empty text at this point means an order by was already written, so newid()
                ' is added only as the last sort key.
                If tmp.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")

                End If

            End If



        End With

        Return tmp.ToString

    End Function

    ''' <summary>
    ''' Each active filter appends, in order, its joiner, an optional "(", the column, the operator,
    ''' the value and an optional ")". Int and ListOfInteger values are written into the SQL as
    ''' literal text; every other value becomes a parameter named after its column and numbered by
    ''' PList.Count.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim tmp As New Text.StringBuilder
        If Not IsNothing(Filters) Then

            With tmp

                ' valid is recomputed for each criterion and decides whether any of its text,
                ' joiner and brackets included, is written.
                Dim valid As Boolean = True

                For Each fil As Criteria In Filters

                    valid = True

                    ' A RangeValues criterion whose RangeInfo is not enabled is skipped
                    ' completely, so any bracket it carries is skipped with it; a Nothing KeyValue
                    ' leaves it counted as valid.
                    If fil.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(fil.KeyValue) Then
                            valid = CType(fil.KeyValue, RangeInfo).Enable
                        End If
                    End If

                    If valid Then
                        Select Case fil.ConditionType
                            ' The joiner is written before the criterion, right after the previous
                            ' text; Empty_ writes no joiner at all.
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select
                        Select Case fil.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case fil.Operation
                            Case EnumOperation.Contains
                                ' For Contains the operation text comes first and opens a
                                ' parenthesis, so the column and the value become its two
                                ' arguments, separated by ", " and closed after the value.
                                .Append(GetOperation(fil.Operation)).Append("(")
                        End Select


                        Select Case fil.ColName
                            ' A criterion with NoColumnName writes no column, so only its operator
                            ' and value appear.
                            Case EnumColumns.NoColumnName
                                'Do nothing
                            Case Else
                                .Append(GetColumnName(fil.ColName))

                        End Select


                        Select Case fil.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(fil.Operation))
                        End Select


                        Select Case fil.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(fil.ColName) & PList.Count
                                Select Case fil.Operation
                                    Case EnumOperation.Contains
                                        ' For Contains the text first passes through
                                        ' GetSearchQuery, so several words become one search
                                        ' expression in a single parameter. Example: "red car"
                                        ' with And_ becomes "red And car".
                                        PList.Add(New SqlClient.SqlParameter(PName, GetSearchQuery(fil.KeyValue.ToString, fil.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlClient.SqlParameter(PName, fil.KeyValue.ToString))
                                End Select
                                .Append(PName)

                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(fil.KeyValue))
                            Case EnumDataType.Int
                                .Append(CInt(fil.KeyValue))
                            Case EnumDataType.RangeValues
                                If valid Then
                                    With CType(fil.KeyValue, RangeInfo)
                                        ' A range uses two parameters numbered one after the
                                        ' other: with two parameters already in PList, a range on
                                        ' Servernow writes "@Servernow2 And @Servernow3", holding
                                        ' FromValue and ToValue.
                                        Dim PName As String = "@" & GetColumnName(fil.ColName) & PList.Count
                                        PList.Add(New SqlClient.SqlParameter(PName, .FromValue))
                                        tmp.Append(PName).Append(" And ")
                                        PName = "@" & GetColumnName(fil.ColName) & PList.Count
                                        PList.Add(New SqlClient.SqlParameter(PName, .ToValue))
                                        tmp.Append(PName)
                                    End With
                                End If
                            ' No_DATA writes no value at all.
                            Case EnumDataType.No_DATA
                            Case Else
                                Dim PName As String = "@" & GetColumnName(fil.ColName) & PList.Count
                                ' Any other data type passes KeyValue as the parameter value
                                ' unchanged, so its SQL type follows the .NET type of that object.
                                PList.Add(New SqlClient.SqlParameter(PName, fil.KeyValue))
                                .Append(PName)
                        End Select

                        Select Case fil.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        ' A closing bracket comes after the value and pairs with an OpenBracket on
                        ' an earlier criterion; bracket balance is not checked.
                        Select Case fil.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If

                Next

            End With
        End If
        Return tmp.ToString


    End Function


    ''' <summary>
    ''' Joins space-separated words with " And " or " Or ". Words inside double quotes are joined
    ''' with " near " instead. Example: "big red" car with And_ gives "big near red" And car.
    ''' The empty words of consecutive spaces are dropped.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_) As String
        Dim resStr As New Text.StringBuilder

        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim InQuotes As Boolean = False

        With resStr

            Do While i < Words.Length

                ' Any i other than 0 counts as True, so a separator is written before every word
                ' but the first.
                If i Then

                    If InQuotes Then

                        ' Inside quotes words are joined with " near " unless one of the two is a
                        ' lone quote character, which is then joined with nothing.
                        If Not Words(i - 1) = """" And Not Words(i) = """" Then .Append(" near ")

                    Else

                        ' Outside quotes the separator comes from ContainsType; any value other
                        ' than And_ and OR_ writes none, so the words run together.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            Case Else

                        End Select

                    End If

                End If

                ' A word with an odd number of quote characters toggles InQuotes. The toggle comes
                ' after the separator was chosen, so the opening word is still joined by And or Or
                ' and the closing word already by near. Example: a "b c d" with And_ gives a And
                ' "b near c near d".
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InQuotes Then
                        InQuotes = False
                    Else
                        InQuotes = True
                    End If
                End If

                resStr.Append(Words(i))

                i += 1
            Loop

        End With

        Return resStr.ToString

    End Function

#Region "Function For Clean String from Noise Words"
    ''' <summary>
    ''' Strip Noise Words form the String
    ''' </summary>
    ''' <param name="s">String Will be cleaned</param>
    ''' <returns>String that contain alphanumeric Only</returns>
    ''' <remarks></remarks>
    Public Function StripNoiseWords(ByVal s As String) As String

        ' Each match is an optional space, then a whole word from the list, a single digit or a
        ' single letter, then an optional space. The \b anchors remove an item only as a whole
        ' word: "the" and "7" go, while "theory" and "10" stay.
        Dim RegEx As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' Each match becomes one space, and IgnoreCase also removes "The" or "THE". Example: "the
        ' big red car of mine" ends as "big red car mine".
        Dim CleanStr As String = System.Text.RegularExpressions.Regex.Replace(s, RegEx, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' Replacing matches with spaces can leave runs of spaces, so they are collapsed to one and
        ' the ends trimmed; punctuation is left in place.
        CleanStr = System.Text.RegularExpressions.Regex.Replace(CleanStr, "\s+", " ")

        Return CleanStr.Trim

    End Function
#End Region


#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clears the cached row; the disposing flag is not consulted, and after the first call
        ' disposedValue stays True so later calls clear nothing again.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Project Properites"

#Region "Enumerators"
    ''' <summary>
    ''' Stored as integers in the Datatype columns (Text_Type = 0 … Date_Type = 4), so the order
    ''' must not change.
    ''' </summary>
    Public Enum EnumFieldDataType
        Text_Type
        Integer_Type
        Decimal_Type
        Boolean_Type
        Date_Type

    End Enum
#End Region

#Region "Functions"
    ''' <summary>
    ''' Builds a two-column lookup table holding a display name and, in "serial", the integer value
    ''' of each EnumFieldDataType member, one row per member in enum order. AcceptChanges marks the
    ''' rows Unchanged, so the table reports no pending changes.
    ''' </summary>
    Public Shared Function GetDataTypes_DataTable() As DataTable

        Dim _Tablex As New DataTable("d")
        With _Tablex.Columns
            .Add("name", GetType(String))
            .Add("serial", GetType(Integer))
        End With

        With _Tablex.Rows
            .Add("حقل نصى", EnumFieldDataType.Text_Type)
            .Add("قيمة رقمية صحيحة", EnumFieldDataType.Integer_Type)
            .Add("قيمة رقمية بفاصلة عشرية", EnumFieldDataType.Decimal_Type)
            .Add("نعم / لا", EnumFieldDataType.Boolean_Type)
            .Add("تاريخ", EnumFieldDataType.Date_Type)
        End With

        _Tablex.AcceptChanges()
        Return _Tablex

    End Function

    ''' <summary>
    ''' Will Translate from EnumFieldDataType to .Net Types
    ''' </summary>
    ''' <param name="_DataType"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Shared Function TranslateCustomFieldDataType(ByVal _DataType As EnumFieldDataType) As Type

        ' A value outside the five members returns Nothing, which the grid helpers then pass to
        ' the PropertyStoreItem constructor as the item type.
        Select Case _DataType
            Case EnumFieldDataType.Boolean_Type
                Return GetType(Boolean)
            Case EnumFieldDataType.Decimal_Type
                Return GetType(Decimal)
            Case EnumFieldDataType.Integer_Type
                Return GetType(Integer)
            Case EnumFieldDataType.Text_Type
                Return GetType(String)
            Case EnumFieldDataType.Date_Type
                Return GetType(Date)
            Case Else : Return Nothing
        End Select
    End Function

    ''' <summary>
    ''' Looks up a template by serial in an in-memory cache table through a DataView filter
    ''' "serial=N" and copies datatype, description, name, serial and status from the first match.
    ''' With no match it returns a new template object with default values instead of Nothing, so
    ''' callers can read .Description or .Datatype without a check. The cache table must contain
    ''' those five columns.
    ''' </summary>
    Protected Shared Function GetCustomFieldTemplate_BySerial(ByVal _CustomFieldTemplate_Serial As Integer, ByVal _CustomFieldsTemplatesCache As DataTable) As CustomFieldsTemplates_DAO.CustomFieldsTemplateInfo

        Dim CustomFieldsTemp_DAOObject As New CustomFieldsTemplates_DAO.CustomFieldsTemplateInfo
        Using _customFieldsView As New DataView(_CustomFieldsTemplatesCache)
            _customFieldsView.RowFilter = "serial=" & _CustomFieldTemplate_Serial
            If _customFieldsView.Count > 0 Then
                Dim drv As DataRowView = _customFieldsView(0)
                CustomFieldsTemp_DAOObject.Datatype = drv("datatype")
                CustomFieldsTemp_DAOObject.Description = drv("description")
                CustomFieldsTemp_DAOObject.Name = drv("name")
                CustomFieldsTemp_DAOObject.Serial = drv("serial")
                CustomFieldsTemp_DAOObject.Status = drv("status")
                drv = Nothing
            End If
        End Using
        Return CustomFieldsTemp_DAOObject
    End Function
    ''' <summary>
    ''' Replaces the stored custom fields of one entity with the values in the grid: it deletes
    ''' every row with SideCode_ and EntityType_, then inserts one row per grid item whose Value is
    ''' not Nothing, with Fieldname from the item label, Fieldvalue as text and Customfield from the
    ''' item name. Nothing happens unless MustSave_ is True or the grid reports changes. The delete
    ''' and the inserts share one transaction only when DBTrans_ is supplied; with Nothing,
    ''' DeleteSomeItems commits its own transaction first and each insert uses its own connection.
    ''' </summary>
    Public Shared Sub SaveCustomFields_InTrans_NoExHandling(ByVal SideCode_ As Integer, EntityType_ As SystemEnums.EnumEntityType, ByRef RadPRopertyGRD_ As Telerik.WinControls.UI.RadPropertyGrid, ByVal ConnStr_ As String, ByVal DBName_ As String, ByVal DBTrans_ As SqlClient.SqlTransaction, ByVal CustomFieldsTemplatesCache_ As DataTable, Scode_ As Integer, ByVal MustSave_ As Boolean)

        If MustSave_ OrElse SoftexEngine.TelerikSharedCode_WinFormsControls.TelerikRadPropertyGrid_WinForms_Softex.HasChanges(RadPRopertyGRD_) Then
            Try
                'First Delete The Custom Fields that already exit in DB For the Entity
                Dim CustomFields_DAO_Obj As New CustomFields_DAO(ConnStr_, DBName_)
                Dim FiltersList As New List(Of Criteria)
                With FiltersList
                    .Add(New Criteria(CustomFields_DAO.EnumColumns.Sidecode, SoftexDAO.EnumDataType.Int, SideCode_, SoftexDAO.EnumOperation.Equal))
                    .Add(New Criteria(CustomFields_DAO.EnumColumns.Entitytype, SoftexDAO.EnumDataType.Int, EntityType_, SoftexDAO.EnumOperation.Equal))
                End With
                ' DeleteSomeItems takes its transaction ByRef and may reassign the variable it
                ' receives, so a local copy keeps DBTrans_ unchanged for the SaveData calls below.
                Dim tmpDeleteTrans As SqlClient.SqlTransaction = DBTrans_
                CustomFields_DAO_Obj.DeleteSomeItems(FiltersList, tmpDeleteTrans)

                Dim tmpRadProp As Telerik.WinControls.UI.PropertyGridItem
                Dim tmpRadPropValue As String
                Dim _CustomFieldID As Integer
                Dim tmpGridFilter As String = ""

                ' The text of the first filter descriptor is saved and cleared so the loop runs
                ' with no filter text on the grid; it is put back after every item is saved, and
                ' stays cleared if saving fails.
                If RadPRopertyGRD_.FilterDescriptors.Count > 0 Then
                    tmpGridFilter = CStr(RadPRopertyGRD_.FilterDescriptors(0).Value)
                    RadPRopertyGRD_.FilterDescriptors(0).Value = ""
                End If

                For Each tmpRadProp In RadPRopertyGRD_.Items

                    If Not IsNothing(tmpRadProp.Value) Then

                        tmpRadPropValue = ""
                        ' Item names are "id" plus the template serial, so removing "id" and
                        ' applying Val gives the serial, e.g. "id17" gives 17; a name without
                        ' leading digits gives 0.
                        _CustomFieldID = Val(tmpRadProp.Name.Replace("id", ""))
                        With GetCustomFieldTemplate_BySerial(_CustomFieldID, CustomFieldsTemplatesCache_)

                            Select Case .Datatype
                                Case CustomFields_DAO.EnumFieldDataType.Boolean_Type
                                    ' Booleans are stored as "1" or "0", which the loader turns
                                    ' back into True for 1 and False for anything else.
                                    If tmpRadProp.Value = True Then
                                        tmpRadPropValue = "1"
                                    Else
                                        tmpRadPropValue = "0"
                                    End If

                                Case CustomFields_DAO.EnumFieldDataType.Date_Type
                                    ' The loader reads a date value back with CInt and getdate, so
                                    ' the text stored here must be an integer.
                                    tmpRadPropValue = getdatex(CDate(tmpRadProp.Value))

                                Case Else
                                    ' Other types are stored as their trimmed text.
                                    tmpRadPropValue = tmpRadProp.Value.ToString.Trim


                            End Select
                            ' Serial 0 always inserts. The grid label is stored as Fieldname.
                            ' SaveData reports failures in its result instead of throwing, so a
                            ' failed insert is thrown here and logged and rethrown by the Catch.
                            If CustomFields_DAO_Obj.SaveData(0, EntityType_, SideCode_, tmpRadProp.Label, tmpRadPropValue, GetCustomFieldTemplate_BySerial(_CustomFieldID, CustomFieldsTemplatesCache_).Datatype, Scode_, _CustomFieldID, DBTrans_).Result_ <> Result.Success Then Throw New Exception("Internal Dao Error at CustomFields_DAO.SaveData, custom field " & _CustomFieldID & " was not saved")

                        End With


                    End If

                Next

                ' Only a non-empty filter text is restored.
                If tmpGridFilter.Length > 0 Then RadPRopertyGRD_.FilterDescriptors(0).Value = tmpGridFilter

            Catch ex As Exception
                LogError(ex, " @@CustomsFields_DAO.SaveCustomFields | Partial Class File")
                ' Rethrown after logging so the caller can roll back DBTrans_.
                Throw ex
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the grid from the stored rows of one side code and entity type: each row becomes a
    ''' PropertyStoreItem named "id" plus its Customfield, typed by its Datatype, labelled with its
    ''' Fieldname and described by the matching template in the cache. The store becomes the grid's
    ''' SelectedObject, and each grid item's Tag is set to the Customfield of the row at the same
    ''' index. Failures are logged and reported as False instead of thrown.
    ''' </summary>
    Public Shared Function LoadCustomFields_WithoutExHandling(ByRef _RadPropertyGrid As Telerik.WinControls.UI.RadPropertyGrid, ByVal _SideCode As Integer, ByVal _EntityType As SystemEnums.EnumEntityType, ByVal _CustomFieldsTemplatesCache As DataTable) As Boolean

        Try
            _RadPropertyGrid.SelectedObject = Nothing
            ' The Tag loop at the end pairs grid item i with table row i, so the grid is left
            ' unsorted.
            _RadPropertyGrid.SortOrder = Windows.Forms.SortOrder.None
            _RadPropertyGrid.Tag = ""

            _RadPropertyGrid.Tag = ""

            ' The DAO is built from the application's startup connection settings rather than from
            ' a parameter.
            Dim CustomFields_DAOObj_ As New CustomFields_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())
            Dim RetCols As New List(Of EnumColumns)
            Dim SchCols As New List(Of Criteria)

            With RetCols

                .Add(EnumColumns.Customfield)
                .Add(EnumColumns.Datatype)
                .Add(EnumColumns.Fieldname)
                .Add(EnumColumns.Fieldvalue)

            End With

            With SchCols
                .Add(New Criteria(CustomFields_DAO.EnumColumns.Entitytype, SoftexDAO.EnumDataType.Int, _EntityType, SoftexDAO.EnumOperation.Equal))
                .Add(New Criteria(CustomFields_DAO.EnumColumns.Sidecode, SoftexDAO.EnumDataType.Int, _SideCode, SoftexDAO.EnumOperation.Equal))
            End With

            ' No sort columns are passed, so rows, and with them the grid items, come in the order
            ' the database returns them.
            Dim tmptbl As DataTable = CustomFields_DAOObj_.GetDataTable(RetCols, SchCols).Tables(0)

            Dim radpropstore As New Telerik.WinControls.UI.RadPropertyStore
            Dim tmpradpropitem As Telerik.WinControls.UI.PropertyStoreItem

            For Each tmprow As DataRow In tmptbl.Rows

                ' The item type comes from TranslateCustomFieldDataType, so a Datatype outside the
                ' five members gives a Nothing type.
                tmpradpropitem = New Telerik.WinControls.UI.PropertyStoreItem(CustomFields_DAO.TranslateCustomFieldDataType(tmprow("datatype")), "id" & tmprow("customfield"))

                Select Case CType(tmprow("datatype"), CustomFields_DAO.EnumFieldDataType)
                    Case CustomFields_DAO.EnumFieldDataType.Boolean_Type
                        ' Val reads the stored text; only a value equal to 1 shows as True.
                        If Val(tmprow("fieldvalue")) = 1 Then
                            tmpradpropitem.Value = True
                        Else
                            tmpradpropitem.Value = False
                        End If
                    Case CustomFields_DAO.EnumFieldDataType.Date_Type
                        ' A date is stored as integer text; getdate turns it into a date that is
                        ' shown as a short date string.
                        tmpradpropitem.Value = getdate(CInt(tmprow("fieldvalue"))).ToShortDateString
                    ' The other types show the stored text as it is; a Datatype outside the five
                    ' members leaves Value unset.
                    Case CustomFields_DAO.EnumFieldDataType.Decimal_Type, CustomFields_DAO.EnumFieldDataType.Integer_Type, CustomFields_DAO.EnumFieldDataType.Text_Type
                        tmpradpropitem.Value = tmprow("fieldvalue")
                End Select
                tmpradpropitem.Description = GetCustomFieldTemplate_BySerial(tmprow("customfield"), _CustomFieldsTemplatesCache).Description
                tmpradpropitem.PropertyName = "id" & tmprow("customfield")
                ' The label is the stored Fieldname, and the save writes the label back as
                ' Fieldname, so the name round-trips through the grid.
                tmpradpropitem.Label = tmprow("fieldname").ToString

                radpropstore.Add(tmpradpropitem)

            Next
            _RadPropertyGrid.SelectedObject = radpropstore

            'Tagging Each Property Item with its Sode To Use it in Save Data
            If tmptbl.Rows.Count > 0 Then
                If _RadPropertyGrid.Items.Count > 0 Then
                    For i As Integer = 0 To tmptbl.Rows.Count - 1
                        ' Tag holds the template serial of the row at the same index.
                        _RadPropertyGrid.Items(i).Tag = tmptbl.Rows(i).Item("customfield")
                    Next
                End If
            End If


            Return True
        Catch ex As Exception
            LogError(ex, " ::@CustomFields_DAO.LoadCustomFields | Partial Class Code File")
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Adds a property item for every active template of the given entity type that the grid does
    ''' not already hold, named "id" plus the template serial, labelled with the template name and
    ''' described from the cache. Failures are logged and passed to Connerror instead of being
    ''' thrown.
    ''' </summary>
    Public Shared Sub AddCustomFieldsToRadPropertyGrid(ByRef _RadGrd As Telerik.WinControls.UI.RadPropertyGrid, ByVal _EntityType As SystemEnums.EnumEntityType, ByVal _CustomTemplatesCacheTable As DataTable)

        Using _CustomFieldsTemplatesView As New DataView(_CustomTemplatesCacheTable)
            ' Both enums are concatenated as their numeric values, so the filter compares the
            ' cached status and entitytype columns with those numbers.
            _CustomFieldsTemplatesView.RowFilter = "status=" & EnumStatus.Active & " and entitytype=" & _EntityType

            Try
                Dim RadPropertyStore_Object As Telerik.WinControls.UI.RadPropertyStore = SoftexEngine.TelerikSharedCode_WinFormsControls.TelerikRadPropertyGrid_WinForms_Softex.GetAllPropertyValues_StoreItems(_RadGrd)
                Dim tmppropitem As Telerik.WinControls.UI.PropertyStoreItem

                For Each tmprow As DataRowView In _CustomFieldsTemplatesView

                    If IsNothing(RadPropertyStore_Object.Item("id" & tmprow("serial"))) Then 'Dont add Property if it is Exist
                        ' The new item gets no Value, and the save skips items whose Value is
                        ' Nothing, so nothing is stored for it until a value is set.
                        tmppropitem = New Telerik.WinControls.UI.PropertyStoreItem(TranslateCustomFieldDataType(tmprow("datatype")), "id" & tmprow("serial"))
                        With tmppropitem
                            .Label = tmprow("name").ToString
                            .Description = CustomFields_DAO.GetCustomFieldTemplate_BySerial(tmprow("serial"), _CustomTemplatesCacheTable).Description
                        End With
                        RadPropertyStore_Object.Add(tmppropitem)
                    End If
                Next
            Catch ex As Exception
                LogError(ex, "CustomFields_DAO.AddCustomFieldsToRadPropertyGrid | Partial Class Field")
                Connerror("")
            End Try
        End Using


    End Sub
#End Region

#End Region

End Class
