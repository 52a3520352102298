''' <summary>
''' Reads and writes rows of the Guards table on SQL Server through ADO.NET, and keeps one cached
''' guardInfo record per instance. LoadItem fills that cache by Serial. The per-column properties
''' read from the cache or write one column and then patch it. SaveData, DeleteItem, the
''' DeleteSomeItems overloads and UpdateDataTable change rows, while GetDataTable and GetListDataObj
''' query them through SQL built from EnumColumns, GetColumnName, Getfilters and GetSortQuery. Each
''' writing member either uses its own connection or joins a caller's SqlTransaction, and inside a
''' transaction every one but SaveData throws on failure so the caller can roll back.
''' </summary>
Public Class Guards_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Passes the connection string and database name to the base class. Every member here builds
    ''' its connections from ConStr, and this class keeps no connection open between calls.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' One cached record shared by every property getter and setter. LoadItem fills it, and the
    ''' setters and getters use it only for the serial it holds.
    ''' </summary>
    Private DataObj As guardInfo = Nothing

    ''' <summary>
    ''' Columns of the Guards table, used to build every query here. GetColumnName turns each member
    ''' into its column name, and that name, prefixed with @, is also the parameter name in SaveData
    ''' and the setters. Movedate is member 0, so any EnumColumns variable left at Nothing means
    ''' Movedate.
    ''' </summary>
    Public Enum EnumColumns
        Movedate
        Serial
        Gtype
        Code
        Remarks
        Scode
        Movecode
        Sidecode
        Sidename
        Movename
        Movetext
        Safe
        Cc
        Activity
        Servernow
        Coin
        Coinrate
        ''' <summary>
        ''' Maps to an empty name. Getfilters then writes no column for that criterion and keeps
        ''' only its operation, value and brackets.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Plain holder for one Guards row. String fields start as empty strings and numbers start at
    ''' zero, so a column that was null or not selected reads as empty or zero rather than Nothing.
    ''' </summary>
    Public Class guardInfo
        Public Movedate As Int32
        Public Serial As Int32
        Public Gtype As Int32
        Public Code As Int32
        Public Remarks As String = ""
        Public Scode As Int32
        Public Movecode As Int32
        Public Sidecode As Int32
        Public Sidename As String = ""
        Public Movename As String = ""
        Public Movetext As String = ""
        Public Safe As Int32
        Public Cc As Int32
        Public Activity As Int32
        ''' <summary>
        ''' Left at the default Date value when the column is null or not read.
        ''' </summary>
        Public Servernow As Date
        Public Coin As Int32
        Public Coinrate As Decimal
    End Class

    ''' <summary>
    ''' Reads one row by Serial with select * and copies each non-null column into a new guardInfo.
    ''' With UpdateInternalObj True, which is the default, the result also replaces the shared
    ''' cache. This includes a result of Nothing after an error, which empties the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As guardInfo
        Dim objReturn As New guardInfo
        Using Conn As New SqlClient.SqlConnection(ConStr)
            ' The serial is sent as a parameter. Only the table and column names are written into
            ' the text.
            Using cmd As New SqlClient.SqlCommand("select * from [" & "Guards" & "] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Conn.Open()
                    Dim Dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                    ' When no row matches, the fields keep their defaults and Serial stays 0
                    ' rather than the value asked for, unless 0 was asked for. The property
                    ' getters then find a cache whose Serial differs, so they query again on every
                    ' read of that serial.
                    If Dr.Read() Then
                        With objReturn
                            ' Taken from the argument rather than from the row, since the where
                            ' clause makes them equal.
                            .Serial = Serial
                            ' Each column is tested for DBNull before conversion, because CInt,
                            ' CStr, CDate and CDec throw on DBNull. A null column leaves the field
                            ' at its default. A column missing from the table throws and ends in
                            ' the Catch.
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Movedate))) Then
                                .Movedate = CInt(Dr(GetColumnName(EnumColumns.Movedate)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Gtype))) Then
                                .Gtype = CInt(Dr(GetColumnName(EnumColumns.Gtype)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Code))) Then
                                .Code = CInt(Dr(GetColumnName(EnumColumns.Code)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Remarks))) Then
                                .Remarks = CStr(Dr(GetColumnName(EnumColumns.Remarks)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Scode))) Then
                                .Scode = CInt(Dr(GetColumnName(EnumColumns.Scode)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Movecode))) Then
                                .Movecode = CInt(Dr(GetColumnName(EnumColumns.Movecode)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Sidecode))) Then
                                .Sidecode = CInt(Dr(GetColumnName(EnumColumns.Sidecode)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Sidename))) Then
                                .Sidename = CStr(Dr(GetColumnName(EnumColumns.Sidename)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Movename))) Then
                                .Movename = CStr(Dr(GetColumnName(EnumColumns.Movename)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Movetext))) Then
                                .Movetext = CStr(Dr(GetColumnName(EnumColumns.Movetext)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Safe))) Then
                                .Safe = CInt(Dr(GetColumnName(EnumColumns.Safe)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Cc))) Then
                                .Cc = CInt(Dr(GetColumnName(EnumColumns.Cc)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Activity))) Then
                                .Activity = CInt(Dr(GetColumnName(EnumColumns.Activity)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Servernow))) Then
                                .Servernow = CDate(Dr(GetColumnName(EnumColumns.Servernow)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Coin))) Then
                                .Coin = CInt(Dr(GetColumnName(EnumColumns.Coin)))
                            End If
                            If Not IsDBNull(Dr(GetColumnName(EnumColumns.Coinrate))) Then
                                .Coinrate = CDec(Dr(GetColumnName(EnumColumns.Coinrate)))
                            End If
                        End With
                    End If
                    ' The reader is closed before the connection. If a conversion throws first,
                    ' the Using blocks still dispose the connection.
                    Dr.Close()
                    Dr = Nothing
                    Conn.Close()
                Catch ex As Exception
                    ' The failure is logged and reported as Nothing instead of being thrown, so
                    ' callers of LoadItem must test the result.
                    LogError(ex, " :: " & "Guards" & ".LoadItem")
                    objReturn = Nothing
                End Try
            End Using
        End Using
        ' Runs after the Using blocks, so the cache is replaced whether the read succeeded, found
        ' no row or failed.
        If UpdateInternalObj Then DataObj = objReturn
        Return objReturn
    End Function

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial, writing the fifteen
    ''' columns passed in. Servernow is never written here. Returns a SaveResult that carries the
    ''' row's Serial on success and 0 on failure. The cached record is not touched, so a property
    ''' read for a cached serial can still return the values from before the save.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Movedate As Int32, ByVal Gtype As Int32, ByVal Code As Int32, ByVal Remarks As String, ByVal Scode As Int32, ByVal Movecode As Int32, ByVal Sidecode As Int32, ByVal Sidename As String, ByVal Movename As String, ByVal Movetext As String, ByVal Safe As Int32, ByVal Cc As Int32, ByVal Activity As Int32, ByVal Coin As Int32, ByVal Coinrate As Decimal, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim SaveRes As New SaveResult
        ' With a transaction, the command runs on the transaction's connection. The caller keeps
        ' that connection open and owns it, so this method neither opens, closes nor disposes it.
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlClient.SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            IsInTrans = True
        End If

        Dim strSQL As New System.Text.StringBuilder
        ' Serial 0 is the marker for a new row. Any other value updates the row that has that
        ' Serial.
        If Serial = 0 Then
            ' @@identity gives the last identity value generated on this connection. The same
            ' batch copies it into the output parameter @newcode straight after the insert.
            strSQL.Append("Insert Into Guards (").Append("[").Append(GetColumnName(EnumColumns.Movedate)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Gtype)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Code)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Remarks)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Scode)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Movecode)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Sidename)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Movename)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Movetext)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Safe)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Cc)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Activity)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Coin)).Append("]").Append(",").Append("[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]").Append(") Values (@Movedate,@Gtype,@Code,@Remarks,@Scode,@Movecode,@Sidecode,@Sidename,@Movename,@Movetext,@Safe,@Cc,@Activity,@Coin,@Coinrate) set @newcode=@@identity")
        Else
            ' Matches on Serial and rewrites all fifteen columns. A caller who wants to change one
            ' value must pass the current value of every other column, or those columns are
            ' overwritten.
            strSQL.Append("UPDATE Guards SET ").Append("[").Append(GetColumnName(EnumColumns.Movedate)).Append("]").Append("= @Movedate,").Append("[").Append(GetColumnName(EnumColumns.Gtype)).Append("]").Append("= @Gtype,").Append("[").Append(GetColumnName(EnumColumns.Code)).Append("]").Append("= @Code,").Append("[").Append(GetColumnName(EnumColumns.Remarks)).Append("]").Append("= @Remarks,").Append("[").Append(GetColumnName(EnumColumns.Scode)).Append("]").Append("= @Scode,").Append("[").Append(GetColumnName(EnumColumns.Movecode)).Append("]").Append("= @Movecode,").Append("[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]").Append("= @Sidecode,").Append("[").Append(GetColumnName(EnumColumns.Sidename)).Append("]").Append("= @Sidename,").Append("[").Append(GetColumnName(EnumColumns.Movename)).Append("]").Append("= @Movename,").Append("[").Append(GetColumnName(EnumColumns.Movetext)).Append("]").Append("= @Movetext,").Append("[").Append(GetColumnName(EnumColumns.Safe)).Append("]").Append("= @Safe,").Append("[").Append(GetColumnName(EnumColumns.Cc)).Append("]").Append("= @Cc,").Append("[").Append(GetColumnName(EnumColumns.Activity)).Append("]").Append("= @Activity,").Append("[").Append(GetColumnName(EnumColumns.Coin)).Append("]").Append("= @Coin,").Append("[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]").Append("= @Coinrate where Serial=@Serial")
        End If
        Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
            strSQL = Nothing
            Comm.CommandType = CommandType.Text
            With Comm.Parameters
                ' Both statements get the same parameter set, including @Serial for the insert and
                ' @newcode for the update. Each statement refers only to the names it uses.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Gtype), Gtype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movecode), Movecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidename), Sidename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movename), Movename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safe), Safe)
                .AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Activity), Activity)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                ' Output Int parameter. After an insert it holds the new identity, and after an
                ' update it is not read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' The caller's connection has a pending transaction, so the command must be enlisted
            ' in it before it runs.
            If IsInTrans Then
                Comm.Transaction = DBTrans
            End If

            Try
                If Not IsInTrans Then
                    Conn.Open()
                End If
                Comm.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Only after an insert is Serial replaced by the new identity, so the result
                    ' carries it. For example, a save with Serial 0 that creates row 42 returns
                    ' 42.
                    Serial = CInt(Comm.Parameters("@newcode").Value)
                End If
                If Not IsInTrans Then
                    Conn.Close()
                End If
                ' An update whose Serial matches no row also ends here as Success, because the
                ' number of affected rows is not checked.
                SaveRes.Finish(Serial, Result.Success, "")
            Catch sqlex As SqlClient.SqlException
                LogError(sqlex, " ::" & "Guards" & ".SaveData")
                If sqlex.Number = 2601 Then
                    'Violation of UNIQUE KEY constraint
                    'Cannot insert duplicate key row in object
                    SaveRes.Finish(0, Result.SavedBefore, "")
                Else
                    ' Errors are returned rather than thrown, even inside a caller's transaction.
                    ' The caller has to check the result before it commits.
                    SaveRes.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::" & "Guards" & ".SaveData")
                SaveRes.Finish(0, Result.Error_, "")
            Finally
                ' Outside a transaction, the connection made above is disposed here on every path.
                ' A caller's connection is left alone.
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return SaveRes
    End Function

    ''' <summary>
    ''' Error_ is member 0, so a variable of this type left at Nothing reads as Error_.
    ''' </summary>
    Public Enum EnumDeleteGuard
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Deletes one row by Serial. On its own connection, failures are logged and returned as
    ''' Error_. Inside a caller's transaction, failures are logged and thrown. That throw is what
    ''' lets DeleteSomeItems and UpdateDataTable abort a whole batch.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteGuard
        Dim ReturnVal As EnumDeleteGuard = Nothing
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlClient.SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            IsInTrans = True
        End If

        Using Comm As New SqlClient.SqlCommand("DELETE FROM " & "Guards" & " WHERE Serial=@Serial", Conn)
            Comm.CommandType = CommandType.Text
            With Comm.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' The transaction is set only when it exists. Otherwise the connection made above
                ' is opened here.
                If IsInTrans Then
                    Comm.Transaction = DBTrans
                Else
                    Conn.Open()
                End If

                ' A Serial that matches no row deletes nothing and still returns Success.
                Comm.ExecuteNonQuery()
                If Not IsInTrans Then
                    Conn.Close()
                End If
                ReturnVal = EnumDeleteGuard.Success
            Catch ex As Exception
                LogError(ex, " ::" & "Guards" & ".DeleteItem")
                If IsInTrans Then
                    ' The thrown exception is new and has no message. The cause is found only in
                    ' the log.
                    Throw New Exception
                End If
                ReturnVal = EnumDeleteGuard.Error_
            Finally
                ' Only a connection made here is disposed. The caller's connection stays open for
                ' the rest of its transaction.
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return ReturnVal
    End Function

    ''' <summary>
    ''' Deletes every listed Serial as one unit. With no transaction passed, it opens one, deletes
    ''' each row through DeleteItem and commits, rolling back on the first failure. With a caller's
    ''' transaction, it joins that transaction and throws on failure without rolling back, which
    ''' leaves the rollback to the caller. Returns True on success.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Done As Boolean = False
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlClient.SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            IsInTrans = True
        End If

        Try
            ' Only when no transaction was passed does this method open the connection and own the
            ' transaction it begins.
            If Not IsInTrans Then
                Conn.Open()
                ' Because DBTrans is ByRef, the caller's variable holds this transaction during the
                ' call. It is set back to Nothing after commit or rollback.
                DBTrans = Conn.BeginTransaction
            End If
            ' An empty list deletes nothing. Outside a caller's transaction, the empty transaction
            ' is committed and True is returned.
            For Each Serial As Integer In Serials
                ' DBTrans is always set at this point, so DeleteItem throws on failure instead of
                ' returning Error_. Either way, control reaches the Catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteGuard.Success Then
                    Throw New Exception
                End If
            Next
            ' A caller's transaction is not committed here. Its rows stay uncommitted until the
            ' caller commits.
            If Not IsInTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                Conn.Close()
            End If
            Done = True
        Catch ex As Exception
            LogError(ex, " ::" & "Guards" & ".DeleteSomeItems")
            Done = False
            If IsInTrans Then
                ' The caller's transaction is left open and is not rolled back. The new exception
                ' tells the caller to roll it back.
                Throw New Exception
            Else
                ' DBTrans can still be Nothing if Open or BeginTransaction failed, which is why it
                ' is tested before the rollback.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Conn.Dispose()
            End If
        End Try
        ' False is returned only on the path without a caller's transaction. Inside one, a failure
        ' always leaves by the throw above.
        Return Done
    End Function

    ''' <summary>
    ''' Finds the Serials that match the filters, then deletes them through the list overload in one
    ''' transaction. An empty or Nothing filter list adds no conditions, so every row with a nonzero
    ''' Serial is selected and deleted.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Done As Boolean = False
        Dim ColsToSelect As New List(Of EnumColumns)
        ColsToSelect.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        Dim dr As DataRow
        ' When DBTrans is given, the read runs inside it and sees the caller's uncommitted
        ' changes. With no transaction, the read and the deletes run on separate connections.
        Dim Ds As DataSet = GetDataTable(ColsToSelect, Filters, , , , , , DBTrans)
        ' Without a transaction a failed read gives a DataSet with no tables; nothing is deleted.
        If Ds.Tables.Count = 0 Then Return False
        For Each dr In Ds.Tables(0).Rows
            ' Only Serial was selected, so each row gives its Serial by column name.
            Serials.Add(CInt(dr(GetColumnName(EnumColumns.Serial))))
        Next
        ' DBTrans is passed ByRef. When it was Nothing, the list overload sets it and then clears
        ' it, so it is Nothing again afterwards.
        If DeleteSomeItems(Serials, DBTrans) Then Done = True
        Return Done
    End Function

    ''' <summary>
    ''' Builds one select on the guards table from the chosen columns, filters, grouping and sort,
    ''' then fills a DataSet whose tables are renamed d0, d1 and so on. Without an enabled RowNumber
    ''' range it is a single query, limited by ResultsCount when that is above 0. With a range,
    ''' Row_number numbers the rows in a common table expression. The page is returned in d0 and the
    ''' count of all matching rows in d1.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim strSQL As New System.Text.StringBuilder
        Dim ParametersList As New List(Of System.Data.SqlClient.SqlParameter)
        ' Paging is on only when RowNumber is given and enabled. Otherwise RowNumber plays no
        ' part.
        Dim GetRows As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then GetRows = True
        End If

        With strSQL

            If GetRows Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' For example, ResultsCount 5 gives 'select  top 5 ' followed by the column names.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            ' A comma follows each column. In the plain form the last comma is removed below, and
            ' in the paged form it separates the columns from Row_number. Column names are written
            ' without brackets here.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If GetRows Then
                .Append("Row_number() over ( order by ")
                Dim HasSortCols As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with ' order by '. That prefix is
                        ' cut off because Row_number has its own, so ' order by [Coin] desc'
                        ' becomes '[Coin] desc'. RandomResults applies here only when sort columns
                        ' are given, as ',newid()' after them.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        HasSortCols = False
                    End If
                Else
                    HasSortCols = False
                End If
                ' With no sort columns the row number follows serial order. If a group by leaves
                ' serial out, the first selected column sets the order instead.
                If Not HasSortCols Then
                    ' Scans the enum names for one spelled serial in any case. Since EnumColumns
                    ' has Serial, the name is found, and the group-by test decides whether it may
                    ' be used.
                    Dim Names() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Names.Length - 1
                        If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasSortCols = True
                            Exit For
                        End If
                    Next
                    If Not HasSortCols Then
                        ' Fallback when grouping leaves Serial out: the first selected column
                        ' orders the rows. This needs Cols to hold at least one column.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The number is returned as a column named RowNumber, which the outer select
                ' filters and sorts on.
                .Append(") as 'RowNumber'")
            Else
                ' Plain form: removes the comma after the last column.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is always the first condition, so rows with Serial 0 are never returned.
            ' Filters follow it and bring their own connectors. Because and binds tighter than or,
            ' an or criterion without brackets can admit rows whatever the conditions before it
            ' say.
            .Append(" From [").Append("guards").Append("] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds each parameter it creates to ParametersList and returns the SQL that
            ' names them. The parameters are attached to the command further down.
            .Append(Getfilters(Filters, ParametersList))

            ' SQL Server requires every selected column to be grouped or aggregated. In the paged
            ' form this also covers the column that orders Row_number, which is why serial is used
            ' there only when it is grouped.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Coll As EnumColumns In GroupBy
                        .Append(GetColumnName(Coll)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            ' The unpaged query sorts in its own ORDER BY. In the paged form the order lives
            ' inside Row_number, and the outer select orders the page by RowNumber.
            If Not GetRows Then
                ' Gives an empty string when there are no sort columns and RandomResults is False.
                ' The order of rows is then up to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' SqlSelect captures everything built so far, from 'with tbl as (' to ')select '.
                ' The count statement below needs it because a common table expression is visible
                ' only to the one statement that follows it.
                Dim SqlSelect As String = .ToString
                ' In the paged form, ResultsCount caps the rows taken from the RowNumber range.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' For example, FromValue 21 and ToValue 40 give 'where RowNumber between 21 and
                ' 40', which is the second page of 20 rows. Both bounds are inclusive.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The second statement repeats the query and counts all its rows, without the
                ' range or the cap. d1 therefore holds one row with RowsCount, from which a caller
                ' can work out the number of pages.
                .Append(";").Append(SqlSelect).Append(" count(*) as RowsCount from tbl")
                SqlSelect = Nothing
            End If
        End With

        Dim dsReturn As New DataSet("D")
        Dim Conn As SqlClient.SqlConnection = Nothing
        ' With a transaction, the query runs on the caller's connection. Without one,
        ' SqlDataAdapter.Fill opens the new connection itself and closes it when it finishes.
        If IsNothing(DBTrans) Then
            Conn = New SqlClient.SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
        End If
        Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
            strSQL = Nothing
            If ParametersList.Count > 0 Then
                For Each Sp As SqlClient.SqlParameter In ParametersList
                    Comm.Parameters.Add(Sp)
                Next
                ' The parameters now belong to the command, so the list is emptied.
                ParametersList.Clear()
            End If
            ParametersList = Nothing
            ' Needed on the caller's connection: SqlClient refuses a command that lacks the
            ' pending transaction.
            If Not IsNothing(DBTrans) Then Comm.Transaction = DBTrans
            Using adp As New SqlClient.SqlDataAdapter(Comm)
                Try
                    ' Fill adds one table for each result set: one for the plain query and two for
                    ' the paged one.
                    adp.Fill(dsReturn)
                    For i As Integer = 0 To dsReturn.Tables.Count - 1
                        ' Renamed d0, d1 and so on, so callers can find the tables by these names
                        ' instead of the adapter's default names.
                        dsReturn.Tables(i).TableName = "d" & CStr(i)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::" & "Guards" & ".GetDataTable")
                    ' Without a transaction, the error is only logged, and the DataSet comes back
                    ' with whatever Fill added, possibly no tables. Inside a transaction, a new
                    ' exception is thrown with the full text of the old one as its message.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return dsReturn
    End Function

    ''' <summary>
    ''' Saves a DataTable's pending changes to Guards in one transaction. Added rows are inserted,
    ''' Modified rows are updated by PrimaryColumn, Deleted rows are removed by Serial and unchanged
    ''' rows are skipped. Only the columns in Columns are written, and the table must have a column
    ''' under each of those names plus Serial. Returns True on success, and throws on failure when a
    ''' caller's transaction is used.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim strSQLInsert As New System.Text.StringBuilder("Insert Into " & "Guards" & " (")
        Dim strSQLUpdate As New System.Text.StringBuilder("Update " & "Guards" & " set ")
        Dim strSQLValues As New System.Text.StringBuilder
        Dim Done As Boolean
        ' One pass builds all three texts. For example, Columns {Code, Remarks} with PrimaryColumn
        ' Serial gives 'Insert Into Guards ([Code],[Remarks]) values (@Code,@Remarks); set
        ' @newcode=@@identity' and 'Update Guards set Code=@Code,Remarks=@Remarks where
        ' Serial=@Serial'.
        For Each ColumnName As EnumColumns In Columns
            strSQLInsert.Append("[").Append(GetColumnName(ColumnName)).Append("]").Append(",")
            If strSQLValues.Length <> 0 Then strSQLValues.Append(",")
            strSQLValues.Append("@").Append(GetColumnName(ColumnName))
            strSQLUpdate.Append(GetColumnName(ColumnName)).Append("=").Append("@").Append(GetColumnName(ColumnName)).Append(",")
        Next
        ' Removes the comma after the last bracketed column name before the values list is added.
        strSQLInsert.Remove(strSQLInsert.Length - 1, 1)
        strSQLInsert.Append(") values (").Append(strSQLValues.ToString).Append("); set @newcode=@@identity")
        strSQLValues = Nothing
        strSQLUpdate.Remove(strSQLUpdate.Length - 1, 1)
        strSQLUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))
        Dim Conn As SqlClient.SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlClient.SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            IsInTrans = True
        End If
        ' The command text is set for each row below, because Added and Modified rows need
        ' different statements.
        Using Comm As New SqlClient.SqlCommand("", Conn)
            Try
                If Not IsInTrans Then
                    Conn.Open()
                    ' With no transaction passed, one is opened here. Since DBTrans is ByRef, the
                    ' caller's variable holds this transaction until it has been committed or
                    ' rolled back, and is then set back to Nothing.
                    DBTrans = Conn.BeginTransaction
                End If
                ' Set whether the transaction was begun here or passed in. A command on that
                ' connection is refused if it is not enlisted.
                Comm.Transaction = DBTrans

                ' Rows are handled in table order. A failure on any row jumps to the Catch, and
                ' when the transaction was begun here, every earlier row in the batch is rolled
                ' back with it.
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                Comm.CommandText = strSQLInsert.ToString
                            Else
                                Comm.CommandText = strSQLUpdate.ToString
                            End If
                            With Comm.Parameters
                                ' The command is reused, so its parameters are cleared for each
                                ' row. Each value comes from the row's column of the same name.
                                .Clear()
                                For Each ColumnName As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(ColumnName), dr(GetColumnName(ColumnName)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    ' An insert gets the output parameter that receives the new
                                    ' identity.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' For an update, the key value comes from the row's
                                    ' PrimaryColumn column.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Comm.ExecuteNonQuery()
                            If dr.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column,
                                ' whatever PrimaryColumn is. AcceptChanges is not called here, so
                                ' rows stay Added or Modified and another call would write them
                                ' again.
                                dr(GetColumnName(EnumColumns.Serial)) = Comm.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' Reading a deleted row's current values throws, so its Serial comes
                            ' from the Original version, whatever PrimaryColumn is. Inside the
                            ' transaction DeleteItem throws on failure, which rolls back the whole
                            ' batch.
                            DeleteItem(CInt(dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next

                ' Only a transaction begun here is committed here. A caller's transaction stays
                ' open for the caller to commit.
                If Not IsInTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Conn.Close()
                End If
                Done = True
            Catch ex As Exception
                LogError(ex, " ::" & "Guards" & ".UpdateDataTable")
                Done = False
                If IsInTrans Then
                    ' The caller's transaction is not rolled back here. The thrown exception tells
                    ' the caller to roll it back.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Conn.Dispose()
                End If
            End Try
        End Using
        ' False is returned only on the path without a caller's transaction.
        Return Done
    End Function

    ''' <summary>
    ''' Runs GetDataTable with the same arguments, never random and never in a transaction, and
    ''' turns each row of the first table into a guardInfo. Only the fields named in Cols are
    ''' filled. Returns Nothing if the query or any conversion fails.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Guards_DAO.guardInfo)
        Dim ListOfDataObj As New List(Of Guards_DAO.guardInfo)
        Try
            ' If GetDataTable failed and returned no tables, Tables(0) throws here and the Catch
            ' turns that into Nothing. In the paged form, the count table d1 is not read.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows()
                Dim objReturn As New Guards_DAO.guardInfo
                With objReturn
                    ' Fields not listed in Cols keep their defaults. NoColumnName matches no Case
                    ' and is skipped.
                    For Each Col As EnumColumns In Cols
                        Select Case Col
                            Case EnumColumns.Movedate
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Movedate = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Serial
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Serial = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Gtype
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Gtype = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Code
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Code = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Remarks
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Remarks = CStr(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Scode
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Scode = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Movecode
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Movecode = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Sidecode
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Sidecode = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Sidename
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Sidename = CStr(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Movename
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Movename = CStr(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Movetext
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Movetext = CStr(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Safe
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Safe = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Cc
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Cc = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Activity
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Activity = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Servernow
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Servernow = CDate(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Coin
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Coin = CInt(dr(GetColumnName(Col)))
                                End If
                            Case EnumColumns.Coinrate
                                If Not IsDBNull(dr(GetColumnName(Col))) Then
                                    .Coinrate = CDec(dr(GetColumnName(Col)))
                                End If
                        End Select
                    Next
                End With
                ListOfDataObj.Add(objReturn)
            Next
        Catch ex As Exception
            LogError(ex, " :: " & "Guards" & ".GetListDataObj")
            ' The rows gathered so far are dropped, so a caller gets either every row or Nothing.
            ListOfDataObj = Nothing
        End Try
        Return ListOfDataObj
    End Function


    ''' <summary>
    ''' Builds a guardInfo from the given values without touching the database or the cache. The
    ''' parameters start with Movedate and then Serial, unlike SaveData, which starts with Serial.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Int32, ByVal Serial As Int32, ByVal Gtype As Int32, ByVal Code As Int32, ByVal Remarks As String, ByVal Scode As Int32, ByVal Movecode As Int32, ByVal Sidecode As Int32, ByVal Sidename As String, ByVal Movename As String, ByVal Movetext As String, ByVal Safe As Int32, ByVal Cc As Int32, ByVal Activity As Int32, ByVal Servernow As Date, ByVal Coin As Int32, ByVal Coinrate As Decimal) As guardInfo
        Dim objreturn As New guardInfo
        With objreturn
            .Movedate = Movedate
            .Serial = Serial
            .Gtype = Gtype
            .Code = Code
            .Remarks = Remarks
            .Scode = Scode
            .Movecode = Movecode
            .Sidecode = Sidecode
            .Sidename = Sidename
            .Movename = Movename
            .Movetext = Movetext
            .Safe = Safe
            .Cc = Cc
            .Activity = Activity
            .Servernow = Servernow
            .Coin = Coin
            .Coinrate = Coinrate
        End With
        Return objreturn
    End Function

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Movedate. All the column properties follow
    ''' the same pattern. Get returns the cached record if it holds this serial and otherwise loads
    ''' by serial. Set writes one column for that serial, then updates the cache if it holds that serial.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' The cache answers only for the serial it holds: reading Movedate(7) after LoadItem(5)
            ' loads record 7.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            End If
            ' A failed LoadItem returns Nothing, and CheckLoaded then throws. A serial that
            ' matches no row returns zeros and empty strings instead, and caches them.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movedate
        End Get
        Set(ByVal value As Int32)
            ' With UpdateDB False, the database is not written and only the cache below can
            ' change. For example, dao(5, False) = 7 sets Movedate for record 5 in memory only,
            ' and only if record 5 is cached.
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movedate)
                ' Serial is an Integer and is written into the text as a number. For serial 5 the
                ' text is 'Update Guards set [Movedate]=@Movedate where Serial=5'. A Serial that
                ' matches no row updates nothing and raises no error.
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    ' In the properties DBTrans is ByVal, and unlike the methods they never begin
                    ' a transaction. They run either on their own connection or inside the
                    ' caller's transaction.
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a transaction the error is rethrown with its cause before the
                        ' cache is touched, so the caller can roll back. Outside one it is logged
                        ' and rethrown the same way, so the cache below is not updated either.
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Movedate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' If nothing or another serial was cached, the cache is left as it is, and the next
                ' read loads from the database.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the Movedate pattern: the cached record answers only for its own Serial, and the
    ''' setter writes only the Gtype column.
    ''' </summary>
    Public Property Gtype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Gtype
            End If
            ' The getter does not use UpdateDB, UpdateInternalObj or DBTrans. It reads on its own
            ' connection and always refreshes the cache, even while the caller holds an open
            ' transaction.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Gtype
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Gtype)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Gtype")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Gtype = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Follows the Movedate pattern: the cached record answers only for its own Serial, and the
    ''' setter writes only the Code column.
    ''' </summary>
    Public Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Code
            End If
            ' The load replaces the whole cached row, so a later read of another column for the
            ' same serial needs no query.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Code
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Code)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Code")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for the Remarks text. The value is sent as a string parameter, so
    ''' quotes inside it need no escaping.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Remarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. With UpdateDB True and no DBTrans, each call opens and closes its
    ''' own connection, so setting several columns this way makes several separate updates.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Scode
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Scode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. To change several columns of one row together, either use SaveData
    ''' or pass the same DBTrans to each setter so the changes commit or roll back as one.
    ''' </summary>
    Public Property Movecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movecode
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movecode
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movecode)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Movecode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. Setting with UpdateInternalObj False writes the database but
    ''' leaves any cached copy of this serial holding the old value until LoadItem runs again.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidecode
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Sidecode
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Sidecode)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Sidecode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for the Sidename text. Reading Sidename and then Movename for the
    ''' same serial costs one query, because the first read caches the whole row.
    ''' </summary>
    Public Property Sidename(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidename
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Sidename
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Sidename)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Sidename")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidename = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. A failed write throws a new exception that carries the server's
    ''' message, with the cause as its InnerException.
    ''' </summary>
    Public Property Movename(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movename
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movename
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movename)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Movename")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movename = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for the Movetext text.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movetext
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Movetext)
                ' For serial 12 the text is 'Update Guards set [Movetext]=@Movetext where
                ' Serial=12', and the new text travels in @Movetext.
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Movetext")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for this Int32 column.
    ''' </summary>
    Public Property Safe(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Safe
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Safe
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Safe)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Safe")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safe = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for this Int32 column.
    ''' </summary>
    Public Property Cc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Cc
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Cc
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Cc)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Cc")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Cc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for the Activity column.
    ''' </summary>
    Public Property Activity(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Activity
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Activity
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Activity)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Activity")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Activity = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. SaveData neither inserts nor updates Servernow, so within this
    ''' class it is written only by this setter and by UpdateDataTable when Servernow is listed in
    ''' Columns.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Servernow")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, for the Coin column.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Coin
        End Get
        Set(ByVal value As Int32)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coin)
                ' For serial 9 the text is 'Update Guards set [Coin]=@Coin where Serial=9'.
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Coin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. The value goes as a Decimal parameter rather than as text.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            End If
            ' The cache is not refreshed by SaveData, so after a SaveData for the cached serial
            ' this returns the cached value rather than the saved one.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Coinrate
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim strSQL As New System.Text.StringBuilder("Update " & "Guards" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Coinrate)
                strSQL.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlClient.SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlClient.SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    IsInTrans = True
                End If
                Using Comm As New SqlClient.SqlCommand(strSQL.ToString, Conn)
                    strSQL = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsInTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then
                            Conn.Close()
                        End If
                    Catch ex As Exception
                        If IsInTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::" & "Guards" & ".Coinrate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' One filter condition for Getfilters. It holds the column, how the value is written
    ''' (DataType), the value, the operation, the connector before it, a bracket before or after it,
    ''' and, for text searches, how the words are joined.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Left at Nothing this is member 0, Movedate, so a Criteria made with the empty
        ''' constructor filters on Movedate unless ColName is set.
        ''' </summary>
        Public ColName As Guards_DAO.EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' The type must suit DataType: a RangeInfo for RangeValues, a List(Of Integer) for
        ''' ListOfInteger, something CInt accepts for Int, and text for Txt.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Used for Contains on text. And_ or OR_ joins the words that GetSearchQuery finds, and
        ''' any other value writes no connector between them.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or


        Public Sub New()

        End Sub

        ''' <summary>
        ''' Defaults: joined with and, no brackets, and search words joined with And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY entry for GetSortQuery: a column and whether it sorts descending.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Maps each EnumColumns member to its column name. The name is used in SQL with or without
    ''' brackets and, prefixed with @, as a parameter name, so it must stay a plain identifier. A
    ''' new column needs its own member here and in guardInfo, LoadItem, GetListDataObj and
    ''' SaveData, since each lists columns one by one.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Gtype : Return "Gtype"
            Case EnumColumns.Code : Return "Code"
            Case EnumColumns.Remarks : Return "Remarks"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Movecode : Return "Movecode"
            Case EnumColumns.Sidecode : Return "Sidecode"
            Case EnumColumns.Sidename : Return "Sidename"
            Case EnumColumns.Movename : Return "Movename"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Safe : Return "Safe"
            Case EnumColumns.Cc : Return "Cc"
            Case EnumColumns.Activity : Return "Activity"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Coin : Return "Coin"
            Case EnumColumns.Coinrate : Return "Coinrate"
            ' An empty name, which Getfilters takes to mean a criterion with no column.
            Case EnumColumns.NoColumnName : Return ""
            ' Reached only by values outside the listed members. For example, CType(99,
            ' EnumColumns) gives '99' as the name.
            Case Else : Return Col.ToString()
        End Select
    End Function

    ''' <summary>
    ''' Builds the ORDER BY clause. For example, Code descending then Serial gives ' order by [Code]
    ''' desc,[Serial]'. With RandomResults this becomes ' order by [Code] desc,[Serial],newid()', so
    ''' rows tied on the listed columns come in random order. Nothing or an empty list with
    ''' RandomResults False returns an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim strSQL As New System.Text.StringBuilder
        With strSQL
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each Col As SortColumn In SortCols
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Removes the comma after the last sort column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' With no sort columns the text is still empty here, so newid() is the only key
                ' and the order is fully random.
                If strSQL.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Turns the criteria, in list order, into SQL text that is appended after 'where
    ''' Serial&lt;&gt;0'. Each criterion is written as connector, optional '(', the operation and
    ''' '(' for Contains, column, operation, value, ')' for Contains, and optional ')'. Text and
    ''' other object values become parameters in PList, while Int values and integer lists are
    ''' written into the text.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim strSQL As New System.Text.StringBuilder
        If Not IsNothing(Filters) Then
            With strSQL
                Dim Val As Boolean = True
                For Each Crit As Criteria In Filters
                    Val = True
                    ' A RangeInfo with Enable False drops the whole criterion, including its
                    ' connector and any bracket it carries.
                    If Crit.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Crit.KeyValue) Then
                        Val = CType(Crit.KeyValue, RangeInfo).Enable
                    End If
                    If Val Then
                        Select Case Crit.ConditionType
                            ' The connector comes first, so even the first criterion is joined to
                            ' Serial<>0. Empty_ writes no connector.
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Crit.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case Crit.Operation
                            ' For Contains the operation comes before the column, like a function
                            ' call: operation text, '(', column, ', ', search parameter, ')'.
                            ' Other operations go between the column and the value.
                            Case EnumOperation.Contains : .Append(GetOperation(Crit.Operation)).Append("(")
                        End Select
                        Select Case Crit.ColName
                            Case EnumColumns.NoColumnName
                            Case Else : .Append(GetColumnName(Crit.ColName))
                        End Select
                        Select Case Crit.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            ' NO_Operation writes nothing between the column and the value.
                            Case EnumOperation.NO_Operation
                            Case Else : .Append(GetOperation(Crit.Operation))
                        End Select
                        Select Case Crit.DataType
                            Case EnumDataType.Txt
                                Select Case Crit.Operation
                                    Case EnumOperation.Contains
                                        ' Text parameters are named by AddFilterParameter and numbered
                                        ' by their place in PList, so two Txt criteria on the same
                                        ' column get two names.
                                        .Append(AddFilterParameter(GetSearchQuery(Crit.KeyValue.ToString, Crit.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Crit.KeyValue.ToString, PList))
                                End Select

                            Case EnumDataType.ListOfInteger
                                ' GetSerialsStrFromList turns the integer list into text, which is
                                ' written into the SQL directly without parameters.
                                .Append(GetSerialsStrFromList(CType(Crit.KeyValue, List(Of Integer))))

                            Case EnumDataType.Int
                                ' Converted with CInt and written as a literal. For example,
                                ' KeyValue 3 on Code gives ' and Code', then the operation text,
                                ' then '3'.
                                .Append(CInt(Crit.KeyValue))

                            Case EnumDataType.RangeValues
                                If Val Then
                                    With CType(Crit.KeyValue, RangeInfo)
                                        ' A range uses two parameters joined by ' And '. As the
                                        ' first two filter values they are named @FilterValue0 and
                                        ' @FilterValue1.
                                        strSQL.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If

                            Case EnumDataType.No_DATA

                            ' Any other DataType sends KeyValue as a parameter whose SQL type
                            ' SqlClient infers from its .NET type.
                            Case Else : .Append(AddFilterParameter(Crit.KeyValue, PList))
                        End Select
                        Select Case Crit.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select

                        ' The closing bracket comes after the value, so a group such as (A or B)
                        ' needs OpenBracket on A and CloseBracket on B.
                        Select Case Crit.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        ' Nothing or an empty list gives an empty string, which leaves Serial<>0 as the only
        ' condition.
        Return strSQL.ToString
    End Function

    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim ParamName As String = "@FilterValue" & CStr(PList.Count)
        Dim Param As New SqlClient.SqlParameter()
        Param.ParameterName = ParamName
        ' Nothing is sent as DBNull.Value, which ADO.NET uses for SQL NULL.
        If IsNothing(Value) Then
            Param.Value = DBNull.Value
        Else
            Param.Value = Value
        End If
        PList.Add(Param)
        Return ParamName
    End Function

    ''' <summary>
    ''' Turns free text into a search expression. Words are joined with ' And ' or ' Or ' according
    ''' to ContainsType, and words inside a double-quoted phrase are joined with ' near '. For
    ''' example, with And_, 'red "big car" fast' splits into red, "big, car", fast and gives 'red
    ''' And "big near car" And fast'.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strSearchQuery As New System.Text.StringBuilder
        ' The split is on spaces, and the empty words that repeated spaces would give are
        ' dropped, so each word gets one connector.
        Dim strArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim JoinNears As Boolean = False
        With strSearchQuery
            While i < strArr.Length
                If i <> 0 Then
                    If JoinNears Then
                        ' Inside a phrase, near is not written next to a token that is only a
                        ' quote mark. For example, '" big car "' splits into ", big, car, " and
                        ' gives '"big near car"'.
                        If Not (strArr(i - 1) = """") And Not (strArr(i) = """") Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside a phrase, words are joined by ContainsType. The connector goes
                        ' before the token that opens a phrase, so the whole phrase is joined to
                        ' the word before it.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A token with an odd number of quotes toggles phrase mode, so "big and car" open
                ' and close a phrase. A single word quoted at both ends leaves phrase mode as it
                ' was.
                If (strArr(i).Length - strArr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If JoinNears Then
                        JoinNears = False
                    Else
                        JoinNears = True
                    End If
                End If
                ' Each token is copied as written, quotes included.
                strSearchQuery.Append(strArr(i))
                i += 1
            End While
        End With
        Return strSearchQuery.ToString()
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from s, matching whole words
    ''' in any case. It then collapses runs of whitespace to one space and trims. For example, 'The
    ''' Red Car of 2' gives 'Red Car'.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim MyString As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim Str As String
        ' Each match, together with at most one whitespace character on either side, becomes one
        ' space, so the words around it stay apart.
        Str = System.Text.RegularExpressions.Regex.Replace(s, MyString, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses the runs of spaces that removing several words in a row leaves behind.
        Str = System.Text.RegularExpressions.Regex.Replace(Str, "\s+", " ")
        Return Str.Trim
    End Function

    ''' <summary>
    ''' Set by the first Dispose so that the cleanup runs only once.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Drops the cached record. This class keeps no connection open between calls, so it has
        ' nothing more of its own to release.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Do not change this code.  Put cleanup code in Dispose(disposing) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the cleanup with disposing True and tells the garbage collector that no finalizer
        ' run is needed. Later calls change nothing more.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
