' Reads, caches and writes rows of the Items table through SqlClient for the items_DAO class,
' using the ConStr connection string and the LogError call inherited from SoftexDAO. LoadItem
' fills one itemInfo and can store it in DataObj, and every per-column property reads through that
' single cached item and keeps it in step when it writes a column. GetDataTable turns column
' lists, Criteria filters, SortColumn lists, grouping and an optional row range into one
' parameterized select. GetListDataObj maps its result into itemInfo lists, and the filter
' overload of DeleteSomeItems uses it to find serials. The delete methods and UpdateDataTable
' either join a transaction the caller passes or open their own connection and transaction,
' finishing only what they opened.
Imports System.Data.SqlClient

Partial Public Class items_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' The single cached item. LoadItem may replace it, a property setter changes it only when it
    ''' holds the setter's serial, and the getters read it before going to the database.
    ''' </summary>
    Private DataObj As itemInfo = Nothing
    ''' <summary>
    ''' Passes the connection string and database name to SoftexDAO, and every method here connects
    ''' through ConStr. The cache starts empty, so the first property read for any serial runs
    ''' LoadItem.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    ''' <summary>
    ''' One member per Items column. GetColumnName maps each member to the SQL column text, and
    ''' GetDataTable finds Serial by scanning these names, so renaming a member changes both.
    ''' </summary>
    Public Enum EnumColumns
        Name
        Serial
        Code
        Supplier
        Maingroup
        Subgroup
        Remarks
        Buyprice
        Sellprice
        Minstock
        Maxstock
        Status
        Salestaxes
        Packsize
        Orderqty
        Lastupdate
        Partno
        Weight
        Volume
        Branch
        Treegroup
        Group3
        Isproduct
        Israw
        Showonline
        Sellprice2
        Sellprice3
        Sellprice4
        Minsellprice
        Internetprice
        Group4
        Hasbatchno
        Ename
        Itemtype
        Costcoin
        Exwork
        DiffCacheTime
        Unit
        ''' <summary>
        ''' Lets a Criteria carry no column: Getfilters writes no column text for it, and
        ''' GetColumnName returns "".
        ''' </summary>
        NoColumnName
    End Enum
    ''' <summary>
    ''' Error_ is value 0, the default, and DeleteItem only moves to Success after ExecuteNonQuery
    ''' returns.
    ''' </summary>
    Public Enum EnumDeleteItem
        Error_
        Success
    End Enum
    ''' <summary>
    ''' One WHERE condition as Getfilters reads it. ConditionType picks the joining " and " or " or
    ''' ", and Position adds "(" before or ")" after the condition. Operation and DataType decide
    ''' how ColName and KeyValue are written, and ContainsType is handed to GetSearchQuery for
    ''' Contains searches on text.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' With DataType RangeValues this must hold a RangeInfo, since Getfilters casts it to read
        ''' Enable, FromValue and ToValue.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or


        Public Sub New()

        End Sub
        ''' <summary>
        ''' A Constructor With Parameters
        ''' </summary>
        ''' <param name="Column">Column</param>
        ''' <param name="DataType_">Type Of Value By Enum EnmDataType</param>
        ''' <param name="Value">The Value its Type must be suitable With DataType_ argument</param>
        ''' <param name="Operation_">Can be Normal Operation like contains, small than and Etc... or even No Operation</param>
        ''' <param name="CondType">Condition between this condition And the Previous one (And , OR)</param>
        ''' <param name="ConditionPosition">Condition Bracket position</param>
        ''' <param name="ContainsSearchType">Only under construction</param>
        ''' <remarks>SoftexDAO.EnumCondition_And_Or is under construction</remarks>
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
    ''' One ORDER BY entry for GetSortQuery; IsDesc adds " desc" after the bracketed column name.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

#Region "Extra Methods"

    ''' <summary>
    ''' Returns the serial of the first row whose code equals ItemCodeStr, or 0 when no row matches
    ''' or the query fails. The failure is logged here and not raised. When codes repeat, which row
    ''' comes first depends on the server.
    ''' </summary>
    Public Function GetItemSerial_ByCode(ByVal ItemCodeStr As String) As Int32

        Using _connection As New SqlClient.SqlConnection(ConStr)

            ' The code is bound as @code, so the text is sent as a value and not as part of the
            ' SQL.
            Using DataAdapter As New SqlClient.SqlDataAdapter("select serial from items where code=@code", _connection)
                With DataAdapter.SelectCommand.Parameters
                    .AddWithValue("@code", ItemCodeStr)
                End With

                Try
                    Using dt As New DataTable("D")
                        DataAdapter.Fill(dt)
                        ' No match and a failure both give 0, so a caller cannot tell them apart
                        ' from the result alone.
                        If dt.Rows.Count = 0 Then Return 0
                        Return CInt(dt.Rows(0).Item("serial"))
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & ":: @Items_DAO_Partial.GetItemSerial_ByCode")
                    Return 0
                End Try
            End Using
        End Using

    End Function
#End Region

    ''' <summary>
    ''' Selects every column of the row with this serial and copies each non-null value into a new
    ''' itemInfo. With UpdateInternalObj True, the default, the result becomes the cached DataObj
    ''' that all the column properties read. When no row matches, the object keeps its defaults with
    ''' Serial 0. When the query or a conversion throws, the error is logged and Nothing is returned
    ''' and, with the default flag, cached.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As itemInfo
        Dim obj As New itemInfo
        With obj
            Using _Connection As New SqlConnection(ConStr)
                ' The column name comes from GetColumnName and the serial is bound as @Serial,
                ' giving: select * from [Items] where [Serial]=@Serial.
                Using _cmd As New SqlClient.SqlCommand("select * from [Items] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", _Connection)
                    With _cmd.Parameters
                        .AddWithValue("@Serial", Serial)
                    End With
                    Try
                        _Connection.Open()
                        Dim _reader As SqlClient.SqlDataReader = _cmd.ExecuteReader
                        ' Only the first row is read; Serial is the key the properties cache on,
                        ' so at most one row is expected.
                        If _reader.Read Then
                            ' Serial is taken from the argument rather than the reader, so the
                            ' cache check in the properties matches the requested number exactly.
                            .Serial = Serial
                            ' Every column is guarded by IsDBNull, so a null leaves the itemInfo
                            ' default ("" or 0). A value of the wrong type for its field raises a
                            ' cast error that the Catch turns into a Nothing result.
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Name))) Then .Name = _reader(GetColumnName(EnumColumns.Name))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Code))) Then .Code = _reader(GetColumnName(EnumColumns.Code))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Supplier))) Then .Supplier = _reader(GetColumnName(EnumColumns.Supplier))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Maingroup))) Then .Maingroup = _reader(GetColumnName(EnumColumns.Maingroup))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Subgroup))) Then .Subgroup = _reader(GetColumnName(EnumColumns.Subgroup))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Remarks))) Then .Remarks = _reader(GetColumnName(EnumColumns.Remarks))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Buyprice))) Then .Buyprice = _reader(GetColumnName(EnumColumns.Buyprice))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Sellprice))) Then .Sellprice = _reader(GetColumnName(EnumColumns.Sellprice))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Minstock))) Then .Minstock = _reader(GetColumnName(EnumColumns.Minstock))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Maxstock))) Then .Maxstock = _reader(GetColumnName(EnumColumns.Maxstock))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Status))) Then .Status = _reader(GetColumnName(EnumColumns.Status))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Salestaxes))) Then .Salestaxes = _reader(GetColumnName(EnumColumns.Salestaxes))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Packsize))) Then .Packsize = _reader(GetColumnName(EnumColumns.Packsize))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Orderqty))) Then .Orderqty = _reader(GetColumnName(EnumColumns.Orderqty))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Lastupdate))) Then .Lastupdate = _reader(GetColumnName(EnumColumns.Lastupdate))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Partno))) Then .Partno = _reader(GetColumnName(EnumColumns.Partno))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Weight))) Then .Weight = _reader(GetColumnName(EnumColumns.Weight))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Volume))) Then .Volume = _reader(GetColumnName(EnumColumns.Volume))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Branch))) Then .Branch = _reader(GetColumnName(EnumColumns.Branch))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Treegroup))) Then .Treegroup = _reader(GetColumnName(EnumColumns.Treegroup))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Group3))) Then .Group3 = _reader(GetColumnName(EnumColumns.Group3))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Isproduct))) Then .Isproduct = _reader(GetColumnName(EnumColumns.Isproduct))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Israw))) Then .Israw = _reader(GetColumnName(EnumColumns.Israw))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Showonline))) Then .Showonline = _reader(GetColumnName(EnumColumns.Showonline))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Sellprice2))) Then .Sellprice2 = _reader(GetColumnName(EnumColumns.Sellprice2))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Sellprice3))) Then .Sellprice3 = _reader(GetColumnName(EnumColumns.Sellprice3))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Sellprice4))) Then .Sellprice4 = _reader(GetColumnName(EnumColumns.Sellprice4))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Minsellprice))) Then .Minsellprice = _reader(GetColumnName(EnumColumns.Minsellprice))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Internetprice))) Then .Internetprice = _reader(GetColumnName(EnumColumns.Internetprice))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Group4))) Then .Group4 = _reader(GetColumnName(EnumColumns.Group4))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Hasbatchno))) Then .Hasbatchno = _reader(GetColumnName(EnumColumns.Hasbatchno))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Ename))) Then .Ename = _reader(GetColumnName(EnumColumns.Ename))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Itemtype))) Then .Itemtype = _reader(GetColumnName(EnumColumns.Itemtype))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Costcoin))) Then .Costcoin = _reader(GetColumnName(EnumColumns.Costcoin))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Exwork))) Then .Exwork = _reader(GetColumnName(EnumColumns.Exwork))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.DiffCacheTime))) Then .DiffCacheTime = _reader(GetColumnName(EnumColumns.DiffCacheTime))
                            If Not IsDBNull(_reader(GetColumnName(EnumColumns.Unit))) Then .Unit = _reader(GetColumnName(EnumColumns.Unit))
                        End If
                        ' The reader is closed before the connection. If an exception is thrown
                        ' earlier, the Using blocks still dispose the command and the connection.
                        _reader.Close()
                        _reader = Nothing
                        _Connection.Close()
                    Catch ex As Exception
                        ' The result is set to Nothing and the exception is not raised, so callers
                        ' such as the property getters must be ready for Nothing.
                        LogError(ex, " :: Items.LoadItem")
                        obj = Nothing
                    End Try
                End Using
            End Using
        End With
        ' This runs for a found row, a missing row and a failure alike, so with the default flag
        ' the cache is replaced even by an empty or Nothing result.
        If UpdateInternalObj Then
            DataObj = obj
        End If
        Return obj
    End Function
    ''' <summary>
    ''' Deletes the row with this serial, either on its own connection or inside the caller's
    ''' transaction. Outside a transaction a failure is logged and returned as Error_. Inside one a
    ''' new, message-less exception is thrown after logging, so the caller can roll back. The cached
    ''' DataObj is not touched even when it holds this serial.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteItem
        Dim blnSuccess As EnumDeleteItem = EnumDeleteItem.Error_
        Dim Moduleconnection As SqlClient.SqlConnection = Nothing
        Dim InsideTrans As Boolean = False
        ' A passed transaction supplies the connection, which must already be open; the Finally
        ' below leaves that connection alone.
        If IsNothing(DBTrans) = True Then
            Moduleconnection = New SqlConnection(ConStr)
        Else
            Moduleconnection = DBTrans.Connection
            InsideTrans = True
        End If

        Using Cmd As New SqlCommand("DELETE FROM Items WHERE Serial=@Serial", Moduleconnection)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If InsideTrans = True Then
                    Cmd.Transaction = DBTrans
                Else
                    Moduleconnection.Open()
                End If

                ' The affected-row count is not checked, so a serial with no row still ends as
                ' Success.
                Cmd.ExecuteNonQuery()

                If InsideTrans = False Then
                    Moduleconnection.Close()
                End If
                blnSuccess = EnumDeleteItem.Success
            Catch ex As Exception
                LogError(ex, " ::Items.DeleteItem")
                If InsideTrans = True Then
                    ' The original error is logged just above; the exception thrown here carries
                    ' no message, so the log is the only record of the cause.
                    Throw New Exception
                Else
                    blnSuccess = EnumDeleteItem.Error_
                End If
            Finally
                If InsideTrans = False Then Moduleconnection.Dispose()
            End Try
        End Using
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Deletes every listed serial as one unit. Without a caller's transaction it opens a
    ''' connection, starts a transaction, and either commits all the deletes or rolls them all back
    ''' and returns False. With a caller's transaction it raises on the first failure and leaves
    ''' commit or rollback to the caller. An empty list commits an empty transaction and returns
    ''' True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim blnSuccess As Boolean = False
        Dim Moduleconnection As SqlClient.SqlConnection = Nothing
        Dim InsideTrans As Boolean = False
        If IsNothing(DBTrans) = True Then
            Moduleconnection = New SqlConnection(ConStr)
        Else
            Moduleconnection = DBTrans.Connection
            InsideTrans = True
        End If
        Try
            ' The transaction is started on the method's own connection only when the caller gave
            ' none.
            If InsideTrans = False Then
                Moduleconnection.Open()
                ' DBTrans is ByRef, so a caller who passed Nothing holds this transaction during
                ' the call; it is set back to Nothing once committed or rolled back.
                DBTrans = Moduleconnection.BeginTransaction
            End If
            ' Each DeleteItem runs inside DBTrans, so a failing delete throws instead of returning
            ' Error_. The check against Success is a second guard that also throws.
            For Each serial In Serials
                If DeleteItem(serial, DBTrans) <> EnumDeleteItem.Success Then Throw New Exception
            Next
            If InsideTrans = False Then
                ' Commit happens only after every serial is deleted; a failure at serial 3 of 5
                ' rolls back serials 1 and 2 as well.
                DBTrans.Commit()
                DBTrans = Nothing
                Moduleconnection.Close()
            End If
            blnSuccess = True
        Catch ex As Exception
            LogError(ex, " ::Items.DeleteSomeItems")
            blnSuccess = False
            If InsideTrans = True Then
                Throw New Exception
            Else
                ' Rollback runs only if the transaction was started, since a failing Open leaves
                ' DBTrans Nothing.
                If IsNothing(DBTrans) = False Then DBTrans.Rollback()
                DBTrans = Nothing
                Moduleconnection.Dispose()
            End If
        End Try
        Return blnSuccess
    End Function
    ''' <summary>
    ''' Finds the serials that match Filters with GetDataTable, then deletes them through the list
    ''' overload, inside DBTrans when one is given. A Nothing or empty filter list adds no condition
    ''' beyond Serial&lt;&gt;0, so every such row is deleted. No matching rows gives an empty list,
    ''' which the list overload commits and reports as True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim blnSuccess As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Int32)
        ' Only the Serial column is selected, with no paging, sorting or grouping, so the DataSet
        ' holds at most one table.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable logs a failed query outside a transaction and returns an empty DataSet;
        ' that case stops here with False before anything is deleted.
        If Ds.Tables.Count = 0 Then Return False
        For Each dr As DataRow In Ds.Tables(0).Rows
            ' The serial value is converted implicitly to Int32 as it is added.
            Serials.Add(dr(GetColumnName(EnumColumns.Serial)))
        Next
        ' DBTrans is passed ByRef again. When it was Nothing, the list overload creates, finishes
        ' and clears its own transaction, so the select above and the deletes do not share one
        ' transaction.
        If DeleteSomeItems(Serials, DBTrans) Then
            blnSuccess = True
        End If
        Return blnSuccess
    End Function

    ''' <summary>
    ''' Builds one select on [items] from the enum arguments and fills a DataSet whose tables are
    ''' renamed d0, d1 and so on. Without paging, Cols, the optional TOP count, filters, GROUP BY
    ''' and ORDER BY make a single statement and a single table. With paging, the same select
    ''' becomes a CTE with a RowNumber column. Table d0 then holds the requested row range and d1
    ''' the total count in RowsCount. Filter values go in as SqlParameters built by Getfilters.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim _connection As SqlClient.SqlConnection
        Dim sb As New System.Text.StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        Dim blnPaging As Boolean = False

        ' Paging needs a RowNumber object with Enable set; a Nothing or disabled range gives the
        ' plain select.
        If IsNothing(RowNumber) = False AndAlso RowNumber.Enable = True Then blnPaging = True

        With sb
            ' In paging mode TOP is not put inside the CTE, so the row numbers cover every
            ' filtered row and the total count stays correct.
            If blnPaging = True Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: ResultsCount 10 with Cols Serial and Name begins "select  top 10
                ' Serial,Name,". The trailing comma is removed further down.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            ' Each column is followed by a comma. In paging mode the last comma is needed before
            ' Row_number, and otherwise the last one is removed.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            If blnPaging = True Then
                ' Row_number needs an ORDER BY, so a column is always found for it: the sort list
                ' first, then serial, then Cols(0).
                .Append("Row_number() over ( order by ")
                Dim sortColFound As Boolean = True
                If IsNothing(SortColumns) = False Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' here so only the column list goes inside OVER(). RandomResults adds
                        ' newid() here only when SortColumns has at least one entry.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        sortColFound = False
                    End If
                Else
                    sortColFound = False
                End If
                ' With no sort list, row numbers follow Serial, which the scan of EnumColumns
                ' names finds, unless a group by leaves serial out.
                If sortColFound = False Then
                    Dim lst As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For i = 0 To lst.Length - 1
                        If lst(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then .Append("serial") : sortColFound = True : Exit For
                    Next
                    ' This needs Cols to hold at least one column. It is reached only when a
                    ' GroupBy list leaves Serial out, and then the first requested column orders
                    ' the row numbers.
                    If sortColFound = False Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Removes the final comma of the column list, which also means Cols must not be
                ' empty here.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is always the first condition, so every filter Getfilters adds begins with
            ' its own " and " or " or ". Rows with serial 0 are never returned.
            .Append(" From [items] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ") 'اضافة الفلاتر
            ' Getfilters appends SQL text and fills PList with @FilterValue0, @FilterValue1 and so
            ' on in the order the placeholders appear.
            .Append(Getfilters(Filters, PList))
            ' The GROUP BY list follows the filters; every selected column must then be grouped or
            ' aggregated, as SQL Server requires.
            If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")

                For Each GColumn As EnumColumns In GroupBy
                    .Append(GetColumnName(GColumn)).Append(",")
                Next

                .Remove(.Length - 1, 1)
            End If


            If blnPaging = False Then
                ' Without paging the ORDER BY comes from GetSortQuery; with no sort list and
                ' RandomResults False it adds nothing, and row order is left to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' The CTE is closed here, and strTmp keeps everything up to ")select " so the
                ' count query below can repeat the same CTE.
                .Append(")select ")
                Dim strTmp As String = .ToString
                ' In paging mode TOP trims only the page, not the count. For example, rows 11 to
                ' 30 with ResultsCount 5 return rows 11 to 15.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Enable is already known to be True in this branch, so the range is always
                ' applied. FromValue and ToValue go through CInt and are written as digits, for
                ' example "between 11 and 20".
                If RowNumber.Enable = True Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement repeats the CTE and selects count(*) as RowsCount, so the
                ' DataSet gets a second table with the total number of filtered rows.
                .Append(";").Append(strTmp).Append(" count(*) as RowsCount from tbl")
                strTmp = Nothing

            End If

        End With
        Dim ds As New DataSet("D")


        ' A passed transaction supplies its open connection. Otherwise a new connection is
        ' created, and Fill opens and closes it.
        If IsNothing(DBTrans) Then
            _connection = New SqlClient.SqlConnection(ConStr)
        Else
            _connection = DBTrans.Connection
        End If

        Using cmd As New SqlClient.SqlCommand(sb.ToString, _connection)
            sb = Nothing
            ' The parameters built by Getfilters move into the command; PList is cleared once they
            ' have been added.
            If PList.Count > 0 Then
                For Each Par As SqlClient.SqlParameter In PList
                    cmd.Parameters.Add(Par)
                Next
                PList.Clear()
            End If
            PList = Nothing

            ' A command run on a connection that has an active transaction must be enlisted in it,
            ' or SqlClient refuses to run it.
            If IsNothing(DBTrans) = False Then cmd.Transaction = DBTrans

            Using _Adapter As New SqlClient.SqlDataAdapter(cmd)
                Try
                    ' Fill adds one table per result set, named Table, Table1 and so on, before
                    ' the loop renames them.
                    _Adapter.Fill(ds)
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ' A plain select gives d0, and a paged select gives d0 for the rows and d1
                        ' for RowsCount.
                        ds.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    LogError(ex, " ::Items.GetDataTable")
                    ' Outside a transaction the error is only logged and the DataSet comes back
                    ' empty or partly filled. Inside one it is raised with the full exception text
                    ' as its message.
                    If IsNothing(DBTrans) = False Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return ds
    End Function
    ''' <summary>
    ''' Writes the Added, Modified and Deleted rows of Tablex to Items in one transaction, using
    ''' only the listed Columns. Added rows are inserted and get their new identity written into the
    ''' row's Serial column. Modified rows are updated where PrimaryColumn equals the row's value,
    ''' and Deleted rows go to DeleteItem by their original Serial. AcceptChanges is not called, so
    ''' the rows keep their states after the method returns.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' The DataTable must hold a column named after each entry in Columns and a Serial column,
        ' since both are read and written by name.
        Dim sbIns As New System.Text.StringBuilder("Insert Into Items (")
        Dim blnSuccess As Boolean
        Dim sbUpd As New System.Text.StringBuilder("Update Items set ")
        Dim sbTmpStr As New System.Text.StringBuilder
        ' One pass builds three texts together: the bracketed insert column list, the @
        ' placeholder list and the "col=@col," update list.
        For Each col In Columns
            sbIns.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If sbTmpStr.Length <> 0 Then sbTmpStr.Append(",")
            sbTmpStr.Append("@").Append(GetColumnName(col))
            sbUpd.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        sbIns.Remove(sbIns.Length - 1, 1)
        ' With Columns Name and Code this gives: Insert Into Items ([Name],[Code]) values
        ' (@Name,@Code); set @newcode=@@identity.
        sbIns.Append(") values (").Append(sbTmpStr.ToString).Append("); set @newcode=@@identity")
        sbTmpStr = Nothing
        sbUpd.Remove(sbUpd.Length - 1, 1) 'remove last comma
        ' The same columns with PrimaryColumn Serial give: Update Items set Name=@Name,Code=@Code
        ' where Serial=@Serial.
        sbUpd.Append(" where " & GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim _connection As SqlClient.SqlConnection = Nothing
        Dim InsideTrans As Boolean = False
        ' Without a caller's transaction one is opened below and owned here, so every row change
        ' commits or rolls back together.
        If IsNothing(DBTrans) Then
            _connection = New SqlClient.SqlConnection(ConStr)
        Else
            _connection = DBTrans.Connection
            InsideTrans = True
        End If

        Using cmd As New SqlClient.SqlCommand("", _connection)
            Try
                If InsideTrans = False Then
                    _connection.Open()
                    ' DBTrans is ByRef, so a caller who passed Nothing holds this transaction during
                    ' the call; it is set back to Nothing once finished.
                    DBTrans = _connection.BeginTransaction
                End If
                cmd.Transaction = DBTrans
                ' Rows are handled in table order; Unchanged and Detached rows match no case and
                ' are skipped.
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        ' Parameters are cleared and rebuilt for every row, because the insert and
                        ' update texts need different extra parameters.
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                cmd.CommandText = sbIns.ToString
                            Else
                                cmd.CommandText = sbUpd.ToString
                            End If
                            With cmd.Parameters
                                .Clear()
                                For Each col In Columns
                                    .AddWithValue("@" & GetColumnName(col), Row.Item(GetColumnName(col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    ' The output parameter receives @@identity from the insert
                                    ' batch, the last identity value created in this session.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key parameter is taken from the row's current value, so
                                    ' changing the key column in the table changes which row is
                                    ' updated.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            ' The new identity is written into the row's Serial column, whatever
                            ' PrimaryColumn is. The row stays Added, so a later call would insert
                            ' it again unless AcceptChanges runs.
                            If Row.RowState = DataRowState.Added Then Row.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A Deleted row exposes only its Original version, so its Serial is
                            ' read from that; DeleteItem takes a serial whatever PrimaryColumn is.
                            ' Inside this transaction DeleteItem throws on failure.
                            DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                ' Only a transaction opened here is committed; a caller's transaction stays open
                ' for the caller.
                If InsideTrans = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    _connection.Close()
                End If
                blnSuccess = True
            Catch ex As Exception
                LogError(ex, " ::Items.UpdateDataTable")
                blnSuccess = False
                If InsideTrans = True Then
                    Throw New Exception
                Else
                    If IsNothing(DBTrans) = False Then DBTrans.Rollback()
                    DBTrans = Nothing
                    _connection.Dispose()
                End If
            End Try
        End Using
        Return blnSuccess
    End Function
    ''' <summary>
    ''' Runs GetDataTable with the same arguments, RandomResults left False and no transaction, then
    ''' copies only the requested columns of each row into a new itemInfo; every other field keeps
    ''' its default. Any failure, including a failed query that leaves no table, is logged and gives
    ''' Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of itemInfo)
        Dim lstInfo As New List(Of itemInfo)
        Try
            ' Only table d0 is read, so in paging mode the RowsCount table is ignored.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim Obj As New itemInfo
                With Obj
                    ' The Select Case matches each requested column to its field; NoColumnName has
                    ' no case and is skipped, and a column listed twice is copied twice with the
                    ' same value.
                    For Each Col In Cols
                        Select Case Col
                            Case EnumColumns.Name : If Not IsDBNull(dr(GetColumnName(Col))) Then .Name = dr(GetColumnName(Col))
                            Case EnumColumns.Serial : If Not IsDBNull(dr(GetColumnName(Col))) Then .Serial = dr(GetColumnName(Col))
                            Case EnumColumns.Code : If Not IsDBNull(dr(GetColumnName(Col))) Then .Code = dr(GetColumnName(Col))
                            Case EnumColumns.Supplier : If Not IsDBNull(dr(GetColumnName(Col))) Then .Supplier = dr(GetColumnName(Col))
                            Case EnumColumns.Maingroup : If Not IsDBNull(dr(GetColumnName(Col))) Then .Maingroup = dr(GetColumnName(Col))
                            Case EnumColumns.Subgroup : If Not IsDBNull(dr(GetColumnName(Col))) Then .Subgroup = dr(GetColumnName(Col))
                            Case EnumColumns.Remarks : If Not IsDBNull(dr(GetColumnName(Col))) Then .Remarks = dr(GetColumnName(Col))
                            Case EnumColumns.Buyprice : If Not IsDBNull(dr(GetColumnName(Col))) Then .Buyprice = dr(GetColumnName(Col))
                            Case EnumColumns.Sellprice : If Not IsDBNull(dr(GetColumnName(Col))) Then .Sellprice = dr(GetColumnName(Col))
                            Case EnumColumns.Minstock : If Not IsDBNull(dr(GetColumnName(Col))) Then .Minstock = dr(GetColumnName(Col))
                            Case EnumColumns.Maxstock : If Not IsDBNull(dr(GetColumnName(Col))) Then .Maxstock = dr(GetColumnName(Col))
                            Case EnumColumns.Status : If Not IsDBNull(dr(GetColumnName(Col))) Then .Status = dr(GetColumnName(Col))
                            Case EnumColumns.Salestaxes : If Not IsDBNull(dr(GetColumnName(Col))) Then .Salestaxes = dr(GetColumnName(Col))
                            Case EnumColumns.Packsize : If Not IsDBNull(dr(GetColumnName(Col))) Then .Packsize = dr(GetColumnName(Col))
                            Case EnumColumns.Orderqty : If Not IsDBNull(dr(GetColumnName(Col))) Then .Orderqty = dr(GetColumnName(Col))
                            Case EnumColumns.Lastupdate : If Not IsDBNull(dr(GetColumnName(Col))) Then .Lastupdate = dr(GetColumnName(Col))
                            Case EnumColumns.Partno : If Not IsDBNull(dr(GetColumnName(Col))) Then .Partno = dr(GetColumnName(Col))
                            Case EnumColumns.Weight : If Not IsDBNull(dr(GetColumnName(Col))) Then .Weight = dr(GetColumnName(Col))
                            Case EnumColumns.Volume : If Not IsDBNull(dr(GetColumnName(Col))) Then .Volume = dr(GetColumnName(Col))
                            Case EnumColumns.Branch : If Not IsDBNull(dr(GetColumnName(Col))) Then .Branch = dr(GetColumnName(Col))
                            Case EnumColumns.Treegroup : If Not IsDBNull(dr(GetColumnName(Col))) Then .Treegroup = dr(GetColumnName(Col))
                            Case EnumColumns.Group3 : If Not IsDBNull(dr(GetColumnName(Col))) Then .Group3 = dr(GetColumnName(Col))
                            Case EnumColumns.Isproduct : If Not IsDBNull(dr(GetColumnName(Col))) Then .Isproduct = dr(GetColumnName(Col))
                            Case EnumColumns.Israw : If Not IsDBNull(dr(GetColumnName(Col))) Then .Israw = dr(GetColumnName(Col))
                            Case EnumColumns.Showonline : If Not IsDBNull(dr(GetColumnName(Col))) Then .Showonline = dr(GetColumnName(Col))
                            Case EnumColumns.Sellprice2 : If Not IsDBNull(dr(GetColumnName(Col))) Then .Sellprice2 = dr(GetColumnName(Col))
                            Case EnumColumns.Sellprice3 : If Not IsDBNull(dr(GetColumnName(Col))) Then .Sellprice3 = dr(GetColumnName(Col))
                            Case EnumColumns.Sellprice4 : If Not IsDBNull(dr(GetColumnName(Col))) Then .Sellprice4 = dr(GetColumnName(Col))
                            Case EnumColumns.Minsellprice : If Not IsDBNull(dr(GetColumnName(Col))) Then .Minsellprice = dr(GetColumnName(Col))
                            Case EnumColumns.Internetprice : If Not IsDBNull(dr(GetColumnName(Col))) Then .Internetprice = dr(GetColumnName(Col))
                            Case EnumColumns.Group4 : If Not IsDBNull(dr(GetColumnName(Col))) Then .Group4 = dr(GetColumnName(Col))
                            Case EnumColumns.Hasbatchno : If Not IsDBNull(dr(GetColumnName(Col))) Then .Hasbatchno = dr(GetColumnName(Col))
                            Case EnumColumns.Ename : If Not IsDBNull(dr(GetColumnName(Col))) Then .Ename = dr(GetColumnName(Col))
                            Case EnumColumns.Itemtype : If Not IsDBNull(dr(GetColumnName(Col))) Then .Itemtype = dr(GetColumnName(Col))
                            Case EnumColumns.Costcoin : If Not IsDBNull(dr(GetColumnName(Col))) Then .Costcoin = dr(GetColumnName(Col))
                            Case EnumColumns.Exwork : If Not IsDBNull(dr(GetColumnName(Col))) Then .Exwork = dr(GetColumnName(Col))
                            Case EnumColumns.DiffCacheTime : If Not IsDBNull(dr(GetColumnName(Col))) Then .DiffCacheTime = dr(GetColumnName(Col))
                            Case EnumColumns.Unit : If Not IsDBNull(dr(GetColumnName(Col))) Then .Unit = dr(GetColumnName(Col))
                        End Select
                    Next
                End With
                ' Every row yields an object even when all its requested columns are DBNull.
                lstInfo.Add(Obj)
            Next

        Catch ex As Exception
            LogError(ex, " :: Items.GetListDataObj")
            ' A failed GetDataTable returns an empty DataSet, so Tables(0) throws and the method
            ' ends here with Nothing.
            Return Nothing
        End Try
        Return lstInfo
    End Function
    ''' <summary>
    ''' Builds an itemInfo from its 38 arguments in itemInfo field order, with no database access.
    ''' The cached DataObj is left as it was.
    ''' </summary>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Int32, ByVal Code As String, ByVal Supplier As Int32, ByVal Maingroup As Int32, ByVal Subgroup As Int32, ByVal Remarks As String, ByVal Buyprice As Decimal, ByVal Sellprice As Decimal, ByVal Minstock As Decimal, ByVal Maxstock As Decimal, ByVal Status As Int32, ByVal Salestaxes As Decimal, ByVal Packsize As Int32, ByVal Orderqty As Decimal, ByVal Lastupdate As DateTime, ByVal Partno As String, ByVal Weight As Decimal, ByVal Volume As Decimal, ByVal Branch As Int32, ByVal Treegroup As Int32, ByVal Group3 As Int32, ByVal Isproduct As Int32, ByVal Israw As Int32, ByVal Showonline As Int32, ByVal Sellprice2 As Decimal, ByVal Sellprice3 As Decimal, ByVal Sellprice4 As Decimal, ByVal Minsellprice As Decimal, ByVal Internetprice As Decimal, ByVal Group4 As Int32, ByVal Hasbatchno As Int32, ByVal Ename As String, ByVal Itemtype As Int32, ByVal Costcoin As Int32, ByVal Exwork As Decimal, ByVal DiffCacheTime As Int32, ByVal Unit As String) As itemInfo
        Dim Obj As New itemInfo
        With Obj
            .Name = Name
            .Serial = Serial
            .Code = Code
            .Supplier = Supplier
            .Maingroup = Maingroup
            .Subgroup = Subgroup
            .Remarks = Remarks
            .Buyprice = Buyprice
            .Sellprice = Sellprice
            .Minstock = Minstock
            .Maxstock = Maxstock
            .Status = Status
            .Salestaxes = Salestaxes
            .Packsize = Packsize
            .Orderqty = Orderqty
            .Lastupdate = Lastupdate
            .Partno = Partno
            .Weight = Weight
            .Volume = Volume
            .Branch = Branch
            .Treegroup = Treegroup
            .Group3 = Group3
            .Isproduct = Isproduct
            .Israw = Israw
            .Showonline = Showonline
            .Sellprice2 = Sellprice2
            .Sellprice3 = Sellprice3
            .Sellprice4 = Sellprice4
            .Minsellprice = Minsellprice
            .Internetprice = Internetprice
            .Group4 = Group4
            .Hasbatchno = Hasbatchno
            .Ename = Ename
            .Itemtype = Itemtype
            .Costcoin = Costcoin
            .Exwork = Exwork
            .DiffCacheTime = DiffCacheTime
            .Unit = Unit
        End With
        Return Obj
    End Function

#Region "Columns Indexer"

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes the item name. A read returns the cached
    ''' item's value when it holds this serial, and otherwise loads the row, which then becomes the cached
    ''' item. A write updates the column, the cached item or both, as UpdateDB and UpdateInternalObj
    ''' say.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' The cache answers a read only when it holds this very serial, so an item cached for
            ' serial 7 does not answer a read for serial 8.
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                ' LoadItem runs with UpdateInternalObj left True, so this read swaps the cache to
                ' the row just loaded. A failed load returns Nothing, which goes to CheckLoaded
                ' with the serial before Name is read.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Name)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Only the value is a parameter; the serial goes into the SQL text as digits, so
                ' serial 42 gives: Update Items set [Name]=@Name where Serial=42.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' The parameter is named after the column, "@Name", matching the placeholder
                    ' built just above.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        ' With a caller's transaction the command joins it and its connection
                        ' stays open. Without one a new connection is opened here and closed right
                        ' after the statement.
                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        ' The number of rows changed is not read, so a serial with no row updates
                        ' nothing and raises no error.
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is raised so the caller can
                        ' roll back. Outside one it is logged and then raised too, so the cache
                        ' below is left as it was.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Name")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' This runs after a database step that worked or was skipped. With no cached item, or one
            ' of another serial, the cache is left as it is and the next get loads the row.
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Code column in the same way as the Name default property, but it is
    ''' called by name, as dao.Code(serial). With serial 15 cached, dao.Code(15) needs no query,
    ''' while dao.Code(16) loads row 16 and makes it the cache.
    ''' </summary>
    Public Property Code(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Code
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Code
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Code)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 15 gives: Update Items set [Code]=@Code where Serial=15, with the new
                ' text bound as @Code.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' A caller's transaction receives the error; without one the failure is
                        ' logged and then raised.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Code")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' After dao.Code(15, False) = "A1", only the cached item changes and the table
                ' keeps the old code. UpdateInternalObj False with UpdateDB True does the reverse.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' An Int32 column handled like Name. Each read of an uncached serial runs a full select *
    ''' through LoadItem, so reading several columns of one item costs one query only while the
    ''' serial stays the same.
    ''' </summary>
    Public Property Supplier(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supplier
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Supplier
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Supplier)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 9 gives: Update Items set [Supplier]=@Supplier where Serial=9.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' AddWithValue infers the SQL type from the .NET type, so an Int32 value is
                    ' sent as int.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Supplier")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' The cached supplier changes only for the same serial. Another cached item stays
                ' as it is, and the next read of this serial loads the row again.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Supplier = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Maingroup column through the same cache-then-load path as Name. For a
    ''' serial with no row, LoadItem gives an itemInfo with every field at its default, and that
    ''' item becomes the cache.
    ''' </summary>
    Public Property Maingroup(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Maingroup
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Maingroup
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Maingroup)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 3 gives: Update Items set [Maingroup]=@Maingroup where Serial=3.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' The Int32 value is sent as int, for example 12 for main group serial 12.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Maingroup")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' The cached value is set after a database step that worked or was skipped.
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Maingroup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Subgroup column, read through the cached item for the same serial or loaded by LoadItem
    ''' otherwise.
    ''' </summary>
    Public Property Subgroup(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Subgroup
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Subgroup
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Subgroup)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' The where clause uses the literal serial, for example where Serial=120.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Subgroup")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' With UpdateDB False the cache still changes, so the cached subgroup can differ
                ' from the table until the row is loaded again.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Subgroup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Remarks column as a String, with the same cache and transaction handling as Name.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Remarks)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 77 gives: Update Items set [Remarks]=@Remarks where Serial=77; the remark
                ' text itself only travels in the parameter.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' A String is sent as nvarchar, sized from the text that is passed.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Remarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Buyprice column as a Decimal, handled like Name.
    ''' </summary>
    Public Property Buyprice(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Buyprice
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Buyprice
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Buyprice)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 5 gives: Update Items set [Buyprice]=@Buyprice where Serial=5.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' The Decimal value is sent as a decimal parameter, so 12.345 goes to the
                    ' server as given, and any rounding depends on the column's scale.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Buyprice")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' The cached price is replaced even when the database step was skipped through
                ' UpdateDB False.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Buyprice = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sellprice column as a Decimal, handled like Name. Sellprice2 to Sellprice4 are separate
    ''' properties with their own columns.
    ''' </summary>
    Public Property Sellprice(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sellprice
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sellprice
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Sellprice)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 21 gives: Update Items set [Sellprice]=@Sellprice where Serial=21.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Sellprice")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' Only a cached item whose Serial equals this serial is updated.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Minstock column as a Decimal. A read of a serial other than the cached one replaces the
    ''' cache, so alternating reads of two serials load each row again every time.
    ''' </summary>
    Public Property Minstock(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Minstock
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Minstock
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Minstock)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 40 gives: Update Items set [Minstock]=@Minstock where Serial=40.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Minstock")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Minstock = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maxstock column as a Decimal, handled like Minstock. No check ties it to Minstock, so any
    ''' pair of values is written as given.
    ''' </summary>
    Public Property Maxstock(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Maxstock
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Maxstock
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Maxstock)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 40 gives: Update Items set [Maxstock]=@Maxstock where Serial=40.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Maxstock")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Maxstock = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Status column as an Int32. toString_Details turns the same number into a display name
    ''' through MC_Translation.GetStatusName.
    ''' </summary>
    Public Property Status(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Status)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 8 gives: Update Items set [Status]=@Status where Serial=8.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Status")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Salestaxes column as a Decimal. toString_Details shows it with two decimals and a "%" sign
    ''' on the following line.
    ''' </summary>
    Public Property Salestaxes(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Salestaxes
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Salestaxes
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Salestaxes)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 8 gives: Update Items set [Salestaxes]=@Salestaxes where Serial=8.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Salestaxes")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salestaxes = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Packsize column as an Int32. toString_Details prints it after the unit, as in "Box × 12".
    ''' </summary>
    Public Property Packsize(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packsize
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packsize
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Packsize)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 31 gives: Update Items set [Packsize]=@Packsize where Serial=31.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Packsize")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packsize = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Orderqty column as a Decimal, handled like Name.
    ''' </summary>
    Public Property Orderqty(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Orderqty
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Orderqty
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Orderqty)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 31 gives: Update Items set [Orderqty]=@Orderqty where Serial=31.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Orderqty")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Orderqty = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Lastupdate column as a DateTime. A DBNull column leaves DateTime.MinValue in the cached
    ''' item, and that value is returned as is.
    ''' </summary>
    Public Property Lastupdate(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As DateTime
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Lastupdate
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Lastupdate
            End If
        End Get
        Set(ByVal Value As DateTime)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Lastupdate)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 6 gives: Update Items set [Lastupdate]=@Lastupdate where Serial=6.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    ' AddWithValue types a DateTime as SqlDbType.DateTime, whose range starts in
                    ' 1753, so a value such as DateTime.MinValue fails when the command runs and
                    ' the setter raises.
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Lastupdate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Lastupdate = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Partno column as a String. toString_Details prints its value only when the trimmed text is
    ''' not empty.
    ''' </summary>
    Public Property Partno(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Partno
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Partno
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Partno)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 14 gives: Update Items set [Partno]=@Partno where Serial=14.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Partno")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Partno = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Weight column as a Decimal. toString_Details shows it with three decimals.
    ''' </summary>
    Public Property Weight(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Weight
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Weight
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Weight)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 14 gives: Update Items set [Weight]=@Weight where Serial=14.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Weight")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Weight = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Volume column as a Decimal, shown with three decimals next to Weight by toString_Details.
    ''' </summary>
    Public Property Volume(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Volume
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Volume
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Volume)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 14 gives: Update Items set [Volume]=@Volume where Serial=14.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Volume")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Volume = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Branch column as an Int32, handled like Name.
    ''' </summary>
    Public Property Branch(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Branch
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Branch
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Branch)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 2 gives: Update Items set [Branch]=@Branch where Serial=2.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Branch")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Branch = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Treegroup column as an Int32, handled like Name.
    ''' </summary>
    Public Property Treegroup(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Treegroup
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Treegroup
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Treegroup)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 2 gives: Update Items set [Treegroup]=@Treegroup where Serial=2.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Treegroup")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Treegroup = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group3 column as an Int32, handled like Maingroup and Subgroup.
    ''' </summary>
    Public Property Group3(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Group3
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Group3
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Group3)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 63 gives: Update Items set [Group3]=@Group3 where Serial=63.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Group3")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Group3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Isproduct column, kept as an Int32. Any integer is accepted and written unchanged.
    ''' </summary>
    Public Property Isproduct(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Isproduct
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Isproduct
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Isproduct)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 63 gives: Update Items set [Isproduct]=@Isproduct where Serial=63.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Isproduct")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Isproduct = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Israw column, an Int32 handled like Isproduct.
    ''' </summary>
    Public Property Israw(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Israw
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Israw
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Israw)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 63 gives: Update Items set [Israw]=@Israw where Serial=63.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Israw")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Israw = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Showonline column, an Int32 handled like Isproduct.
    ''' </summary>
    Public Property Showonline(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Showonline
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Showonline
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Showonline)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 100 gives: Update Items set [Showonline]=@Showonline where Serial=100.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Showonline")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Showonline = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sellprice2 column as a Decimal. toString_Details prints it as the second sell price with two
    ''' decimals.
    ''' </summary>
    Public Property Sellprice2(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sellprice2
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sellprice2
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Sellprice2)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 100 gives: Update Items set [Sellprice2]=@Sellprice2 where Serial=100.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Sellprice2")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sellprice3 column as a Decimal, handled like Sellprice2.
    ''' </summary>
    Public Property Sellprice3(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sellprice3
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sellprice3
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Sellprice3)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 100 gives: Update Items set [Sellprice3]=@Sellprice3 where Serial=100.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Sellprice3")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice3 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Sellprice4 column as a Decimal. In toString_Details it is the last price before the tax
    ''' line.
    ''' </summary>
    Public Property Sellprice4(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sellprice4
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sellprice4
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Sellprice4)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 100 gives: Update Items set [Sellprice4]=@Sellprice4 where Serial=100.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Sellprice4")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sellprice4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Minsellprice column as a Decimal. No check against the other prices is made here, so any
    ''' value is written.
    ''' </summary>
    Public Property Minsellprice(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Minsellprice
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Minsellprice
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Minsellprice)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 55 gives: Update Items set [Minsellprice]=@Minsellprice where Serial=55.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Minsellprice")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Minsellprice = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Internetprice column as a Decimal, handled like Sellprice.
    ''' </summary>
    Public Property Internetprice(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Internetprice
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Internetprice
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Internetprice)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 55 gives: Update Items set [Internetprice]=@Internetprice where
                ' Serial=55.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Internetprice")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Internetprice = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Group4 column as an Int32, handled like Group3.
    ''' </summary>
    Public Property Group4(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Group4
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Group4
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Group4)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 55 gives: Update Items set [Group4]=@Group4 where Serial=55.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Group4")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Group4 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Hasbatchno column, an Int32 handled like Isproduct.
    ''' </summary>
    Public Property Hasbatchno(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Hasbatchno
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Hasbatchno
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Hasbatchno)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 18 gives: Update Items set [Hasbatchno]=@Hasbatchno where Serial=18.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Hasbatchno")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Hasbatchno = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Ename column as a String, handled like Name but only reachable by its property name.
    ''' </summary>
    Public Property Ename(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Ename
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Ename
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Ename)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 18 gives: Update Items set [Ename]=@Ename where Serial=18.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Ename")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Ename = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Itemtype column as an Int32, handled like Name.
    ''' </summary>
    Public Property Itemtype(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemtype
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Itemtype
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Itemtype)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 18 gives: Update Items set [Itemtype]=@Itemtype where Serial=18.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Itemtype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemtype = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Costcoin column as an Int32, handled like Name.
    ''' </summary>
    Public Property Costcoin(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Costcoin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Costcoin
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Costcoin)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 27 gives: Update Items set [Costcoin]=@Costcoin where Serial=27.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Costcoin")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Costcoin = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Exwork column as a Decimal, handled like Buyprice.
    ''' </summary>
    Public Property Exwork(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Exwork
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Exwork
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Exwork)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 27 gives: Update Items set [Exwork]=@Exwork where Serial=27.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Exwork")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Exwork = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' DiffCacheTime column as an Int32. Here it is stored and read like any other column and has
    ''' no effect on DataObj caching.
    ''' </summary>
    Public Property DiffCacheTime(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.DiffCacheTime
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).DiffCacheTime
            End If
        End Get
        Set(ByVal Value As Int32)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.DiffCacheTime)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 27 gives: Update Items set [DiffCacheTime]=@DiffCacheTime where
                ' Serial=27.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.DiffCacheTime")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.DiffCacheTime = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Unit column as a String. toString_Details prints it before the pack size.
    ''' </summary>
    Public Property Unit(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Unit
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Unit
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB = True Then
                Dim SQLstr As System.Text.StringBuilder = New System.Text.StringBuilder("Update Items set ")
                Dim ColNameStr As String = GetColumnName(EnumColumns.Unit)
                SQLstr.Append("[").Append(ColNameStr).Append("]=@").Append(ColNameStr)
                ' Serial 27 gives: Update Items set [Unit]=@Unit where Serial=27.
                SQLstr.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _connection As SqlClient.SqlConnection = Nothing
                Dim InsideTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    _connection = New SqlClient.SqlConnection(ConStr)
                Else
                    _connection = DBTrans.Connection
                    InsideTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(SQLstr.ToString, _connection)
                    SQLstr = Nothing
                    cmd.Parameters.AddWithValue("@" & ColNameStr, Value)
                    Try

                        If InsideTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            _connection.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If InsideTrans = False Then
                            _connection.Close()
                        End If
                    Catch ex As Exception
                        ' The error is raised inside a caller's transaction, and logged and raised otherwise.
                        If InsideTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Items.Unit")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If InsideTrans = False Then
                            _connection.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' This is the last per-column property. Each of them updates only its own field of
                ' the cached item, so the other cached fields keep the values from the last
                ' LoadItem.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Unit = Value
            End If
        End Set
    End Property

#End Region

#Region "Columns Names"
    ''' <summary>
    ''' GetColumnName(Col as EnumColumns ) as String 
    ''' </summary>
    ''' <param name="Col">EnumColumns > (Name
    ''' ,Serial
    ''' ,Code
    ''' ,Supplier
    ''' ,Maingroup
    ''' ,Subgroup
    ''' ,Remarks
    ''' ,Buyprice
    ''' ,Sellprice
    ''' ,Minstock
    ''' ,Maxstock
    ''' ,Status
    ''' ,Salestaxes
    ''' ,Packsize
    ''' ,Orderqty
    ''' ,Lastupdate
    ''' ,Partno
    ''' ,Weight
    ''' ,Volume
    ''' ,Branch
    ''' ,Treegroup
    ''' ,Group3
    ''' ,Isproduct
    ''' ,Israw
    ''' ,Showonline
    ''' ,Sellprice2
    ''' ,Sellprice3
    ''' ,Sellprice4
    ''' ,Minsellprice
    ''' ,Internetprice
    ''' ,Group4
    ''' ,Hasbatchno
    ''' ,Ename
    ''' ,Itemtype
    ''' ,Costcoin
    ''' ,Exwork
    ''' ,DiffCacheTime
    ''' ,Unit)</param>
    ''' <returns >String</returns >
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Each member maps to column text spelled like the member itself, so the SQL built in this
        ' class uses the enum names as column names.
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.Supplier
                Return "Supplier"
            Case EnumColumns.Maingroup
                Return "Maingroup"
            Case EnumColumns.Subgroup
                Return "Subgroup"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Buyprice
                Return "Buyprice"
            Case EnumColumns.Sellprice
                Return "Sellprice"
            Case EnumColumns.Minstock
                Return "Minstock"
            Case EnumColumns.Maxstock
                Return "Maxstock"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Salestaxes
                Return "Salestaxes"
            Case EnumColumns.Packsize
                Return "Packsize"
            Case EnumColumns.Orderqty
                Return "Orderqty"
            Case EnumColumns.Lastupdate
                Return "Lastupdate"
            Case EnumColumns.Partno
                Return "Partno"
            Case EnumColumns.Weight
                Return "Weight"
            Case EnumColumns.Volume
                Return "Volume"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Treegroup
                Return "Treegroup"
            Case EnumColumns.Group3
                Return "Group3"
            Case EnumColumns.Isproduct
                Return "Isproduct"
            Case EnumColumns.Israw
                Return "Israw"
            Case EnumColumns.Showonline
                Return "Showonline"
            Case EnumColumns.Sellprice2
                Return "Sellprice2"
            Case EnumColumns.Sellprice3
                Return "Sellprice3"
            Case EnumColumns.Sellprice4
                Return "Sellprice4"
            Case EnumColumns.Minsellprice
                Return "Minsellprice"
            Case EnumColumns.Internetprice
                Return "Internetprice"
            Case EnumColumns.Group4
                Return "Group4"
            Case EnumColumns.Hasbatchno
                Return "Hasbatchno"
            Case EnumColumns.Ename
                Return "Ename"
            Case EnumColumns.Itemtype
                Return "Itemtype"
            Case EnumColumns.Costcoin
                Return "Costcoin"
            Case EnumColumns.Exwork
                Return "Exwork"
            Case EnumColumns.DiffCacheTime
                Return "DiffCacheTime"
            Case EnumColumns.Unit
                Return "Unit"
            Case EnumColumns.NoColumnName
                ' An empty name lets a Criteria stand without a column, for example a bracket-only
                ' condition in Getfilters.
                Return ""
            Case Else
                ' A value outside the enum prints as its number, so CType(99, EnumColumns) gives
                ' "99".
                Return Col.ToString
        End Select
    End Function

#End Region

#Region "Methods() Not exported to the world "

    ''' <summary>
    ''' Returns " order by " plus bracketed columns, optionally with " desc", and optionally newid()
    ''' for random order; with no sort columns and no randomness it returns "". For example, Name
    ''' desc then Code gives " order by [Name] desc,[Code]", and RandomResults turns that into "
    ''' order by [Name] desc,[Code],newid()".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        With sb
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortColObj As SortColumn In SortCols
                    ' Every entry ends with a comma, and the last one is removed after the loop.
                    .Append("[").Append(GetColumnName(SortColObj.Column)).Append("]").Append(IIf(SortColObj.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            ' newid() gives every row a fresh random value, so ordering by it shuffles the rows.
            ' After real sort columns it only breaks ties among equal values.
            If RandomResults = True Then
                If sb.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' Builds the WHERE tail that follows "Serial&lt;&gt;0 " in GetDataTable and adds a
    ''' SqlParameter to PList for each bound value. Each enabled filter writes, in order: its
    ''' joining word, an optional "(", the column with its operation text, the value, and an
    ''' optional ")". A Nothing filter list gives "".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        Dim sb As New System.Text.StringBuilder
        If IsNothing(Filters) = False Then
            With sb
                Dim ConNotValueRangeEnable As Boolean = True
                For Each Filtr As Criteria In Filters
                    ConNotValueRangeEnable = True
                    ' A RangeValues filter whose RangeInfo has Enable False is skipped entirely,
                    ' together with its joining word and any bracket it carries.
                    If Filtr.DataType = EnumDataType.RangeValues AndAlso IsNothing(Filtr.KeyValue) = False Then ConNotValueRangeEnable = CType(Filtr.KeyValue, RangeInfo).Enable
                    If ConNotValueRangeEnable = True Then
                        ' The joining word links this condition to the text before it, which for
                        ' the first filter is the Serial<>0 condition. Empty_ writes no word.
                        Select Case Filtr.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                'its meen first Obj
                        End Select
                        Select Case Filtr.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        ' Contains is written as a function call around the column and value, as
                        ' <operation>(Column, @FilterValueN); other operations sit between the
                        ' column and the value.
                        If Filtr.Operation = EnumOperation.Contains Then .Append(GetOperation(Filtr.Operation)).Append("(")

                        ' NoColumnName writes no column, so the operation and value stand alone in
                        ' the SQL.
                        Select Case Filtr.ColName
                            Case EnumColumns.NoColumnName
                            Case Else : .Append(GetColumnName(Filtr.ColName))
                        End Select

                        Select Case Filtr.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else : .Append(GetOperation(Filtr.Operation))
                        End Select

                        ' DataType decides how KeyValue reaches the SQL. Txt, RangeValues and the
                        ' default case go through parameters, while Int and ListOfInteger are
                        ' written into the text.
                        Select Case Filtr.DataType
                            Case EnumDataType.Txt
                                If Filtr.Operation = EnumOperation.Contains Then
                                    ' Text parameters get numbered names like the other values,
                                    ' so two Txt filters on one column have two names.
                                    .Append(AddFilterParameter(PList, GetSearchQuery(Filtr.KeyValue.ToString, Filtr.ContainsType)))
                                Else
                                    .Append(AddFilterParameter(PList, Filtr.KeyValue.ToString))
                                End If
                            ' GetSerialsStrFromList turns the list into SQL text directly, with no
                            ' parameter.
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(Filtr.KeyValue))
                            ' CInt runs first, so the text written is always a whole number, for
                            ' example 7 for a KeyValue of 7.
                            Case EnumDataType.Int : .Append(CInt(Filtr.KeyValue))
                            Case EnumDataType.RangeValues
                                If ConNotValueRangeEnable Then
                                    With CType(Filtr.KeyValue, RangeInfo)
                                        ' A range takes two parameters joined by " And ". The
                                        ' first filter in a list would give @FilterValue0 And
                                        ' @FilterValue1.
                                        sb.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type binds KeyValue as-is, with its SQL type
                                ' inferred from the object.
                                .Append(AddFilterParameter(PList, Filtr.KeyValue))
                        End Select

                        Select Case Filtr.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        ' Brackets are written only where Position asks for them, so every
                        ' OpenBracket needs a matching CloseBracket later in the list.
                        Select Case Filtr.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select

                    End If
                Next

            End With
        End If
        Return sb.ToString
    End Function

    Private Shared Function AddFilterParameter(ByVal PList As List(Of SqlClient.SqlParameter), ByVal Value As Object) As String
        Dim ParName As String = "@FilterValue" & PList.Count
        Dim Par As New SqlClient.SqlParameter()
        Par.ParameterName = ParName
        ' Nothing becomes DBNull.Value, so the parameter is still sent.
        Par.Value = If(IsNothing(Value), CObj(DBNull.Value), Value)
        PList.Add(Par)
        Return ParName
    End Function

    ''' <summary>
    ''' Turns typed search words into a full-text query. Words are joined with " And " or " Or "
    ''' according to ContainsType, and words inside a quoted phrase are joined with " near ". For
    ''' example, "red cup" gives "red And cup", and with OR_ it gives "red Or cup".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New System.Text.StringBuilder
        ' This splits on spaces, and drops the empty words that a double, leading or trailing
        ' space would leave.
        Dim strs() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Int32 = 0
        Dim blnExactPhase As Boolean = False
        With sb

            ' Trace of the input with a quoted "red cup" phrase followed by mug: the words are
            ' "red, cup" and mug. The first word opens phrase mode, the second gets " near " and
            ' closes it, and the third gets " And ".
            For i = 0 To strs.Length - 1
                If i <> 0 Then
                    If blnExactPhase = True Then
                        ' Inside a phrase, " near " is skipped when either word is a lone quote
                        ' mark, so the quote is not linked to a word with near.
                        If strs(i - 1) <> """" And strs(i) <> """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' An odd number of quotes in a word toggles phrase mode, so a word with two quotes
                ' leaves the mode unchanged.
                If (strs(i).Length - strs(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If blnExactPhase = True Then
                        blnExactPhase = False
                    Else
                        blnExactPhase = True
                    End If
                End If
                ' Each word is copied with its quote marks, so the phrase keeps its quotes in the
                ' final text.
                sb.Append(strs(i))
            Next

        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes the listed English stop words, single digits and single letters as whole words,
    ''' ignoring case. It then collapses whitespace and trims. Example: "The Red Cup of Tea" gives
    ''' "Red Cup Tea".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' english attempt to implement a remove stop functions
        ' http://www.ranks.nl/stopwords
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim compRegEx As New System.Text.RegularExpressions.Regex(pattern, System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Each match, together with one optional whitespace on each side, becomes a single space.
        ' For example, "Item 10 of 2" loses " of " and "2" but keeps "10", because \b needs a word
        ' boundary after the single digit.
        Dim str As String = compRegEx.Replace(s, " ")
        ' The spaces left by the replacements are collapsed before the final Trim.
        Dim str2 As String = System.Text.RegularExpressions.Regex.Replace(str, "\s+", " ")
        Return str2.Trim()
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls
    ''' <summary>
    ''' The disposing flag is not used; both paths only drop the cached item, and a second call
    ''' finds disposedValue True and does nothing more.
    ''' </summary>
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then


            ' Dropping DataObj means any later property read loads its row again.
            DataObj = Nothing
        End If
        ' The flag is set on every call, so the cache is cleared at most once.
        Me.disposedValue = True
    End Sub
    ''' <summary>
    ''' Clears the cache through Dispose(True) and tells the garbage collector that no finalizer
    ''' needs to run for this object.
    ''' </summary>
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
