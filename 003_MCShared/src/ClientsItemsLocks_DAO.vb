' Reads and writes rows of the SQL Server table ClientsItemsLocks, keyed by the identity column
' Serial, and builds the SQL text for each call from the names GetColumnName gives the EnumColumns
' members. Single rows travel as ClientsItemsLockinfo objects through LoadItem, SaveData and the
' per-column properties, which share one cached record in DataObj. Lists and pages come back as
' DataSets from GetDataTable, whose Criteria filters Getfilters turns into SQL text and
' parameters. Every writing method takes an optional SqlTransaction: with one, it runs on that
' transaction's connection and leaves commit and rollback to the caller; without one, it opens its
' own connection.
Imports System.Data.SqlClient
Imports System.Text
''' <summary>
''' Implements IDisposable only so the cached record can be dropped; no connection stays open
''' between calls, because each method opens and disposes its own or borrows the caller's.
''' </summary>
Public Class ClientsItemsLocks_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "             --- Properties ---"
    ''' <summary>
    ''' Cache of the last record loaded. Every per-column property getter returns its field
    ''' when it holds the Serial passed, and loads that Serial otherwise. This lasts until LoadItem
    ''' with UpdateInternalObj replaces it or Dispose clears it.
    ''' </summary>
    Private DataObj As ClientsItemsLockinfo = Nothing

    Private TimeOut_ As Integer = 30
    ''' <summary>
    ''' Seconds given to CommandTimeout by LoadItem, SaveData, DeleteItem, GetDataTable,
    ''' UpdateDataTbl and UpdateData; the per-column property setters and GetLockedItems_DataTable
    ''' leave their commands at the SqlCommand default.
    ''' </summary>
    Public Property TimeOut() As Integer
        Get
            Return TimeOut_
        End Get
        Set(ByVal value As Integer)
            ' Zero or a negative value cannot be stored: either one resets the timeout to 30, so 0
            ' here never means the unlimited wait it would mean on SqlCommand itself.
            If value <= 0 Then
                TimeOut_ = 30
            Else
                TimeOut_ = value
            End If
        End Set
    End Property
#End Region

#Region "         ----  Enums  --------"

    ''' <summary>
    ''' Each member except AllColumns and NoColumnName names a table column through GetColumnName.
    ''' AllColumns becomes * in GetDataTable's select list, and NoColumnName lets a Criteria write
    ''' its operator and value with no column in front, as Getfilters shows.
    ''' </summary>
    Public Enum EnumColumns
        AllColumns
        ClientID
        ItemCode
        Store
        QTY
        PackSize
        PackCode
        Scode
        ServerNow
        LockStatus
        Remarks
        LockValidTill
        Serial
        NoColumnName
    End Enum

    ''' <summary>
    ''' Result of DeleteItem. Error_ has the value 0, so a new or unassigned value of this type
    ''' reads as a failure until Success is set.
    ''' </summary>
    Enum EnumDeleteClientsItemsLock
        Error_
        Success
    End Enum

    ''' <summary>
    ''' These values are compared as integers with the LockStatus column: Unlocked 0, Locked 1,
    ''' Fullfiled 2. Filter_ShowAll is only a filter choice, which GetLockedItems_DataTable reads as
    ''' no status condition at all.
    ''' </summary>
    Enum EnumLockStatus
        Unlocked
        Locked
        Fullfiled
        Filter_ShowAll
    End Enum

#End Region

#Region "        --------- Constructors -------"
    ''' <summary>
    ''' The base class constructor receives both strings. Nothing else is set up here, and no
    ''' connection is opened until a method runs.
    ''' </summary>
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub
#End Region

#Region "        ------ Load Item ----------"

    ''' <summary>
    ''' Reads one row by Serial with select * and copies each non-null column into a new
    ''' ClientsItemsLockinfo; a null column keeps the field default, 0 or an empty Remarks. Serial
    ''' is taken from the argument, not from the row. When no row matches, the result is still a new
    ''' object, with every field at its default and Serial 0. Any exception, such as a column
    ''' missing from the row, is logged and gives Nothing. With UpdateInternalObj the result,
    ''' Nothing included, becomes the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ClientsItemsLockinfo
        Dim ClientsItemsLock As New ClientsItemsLockinfo
        Using con As New SqlConnection(ConStr)
            ' Only the column name is built into the text; the Serial value itself goes in as a
            ' parameter.
            Using cmd As New SqlCommand("select * from [ClientsItemsLocks] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", con)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    cmd.CommandTimeout = TimeOut
                    con.Open()
                    Dim dr As SqlDataReader = cmd.ExecuteReader
                    ' Only the first row returned is read.
                    If dr.Read Then
                        ClientsItemsLock.Serial = Serial

                        ' Each column is read by its name and skipped when null; a column absent
                        ' from the result throws and sends the whole load to the catch, which
                        ' returns Nothing.
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.ClientID))) Then ClientsItemsLock.ClientID = dr(GetColumnName(EnumColumns.ClientID))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.ItemCode))) Then ClientsItemsLock.ItemCode = dr(GetColumnName(EnumColumns.ItemCode))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Store))) Then ClientsItemsLock.Store = dr(GetColumnName(EnumColumns.Store))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.QTY))) Then ClientsItemsLock.QTY = dr(GetColumnName(EnumColumns.QTY))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.PackSize))) Then ClientsItemsLock.PackSize = dr(GetColumnName(EnumColumns.PackSize))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.PackCode))) Then ClientsItemsLock.PackCode = dr(GetColumnName(EnumColumns.PackCode))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Scode))) Then ClientsItemsLock.Scode = dr(GetColumnName(EnumColumns.Scode))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.ServerNow))) Then ClientsItemsLock.ServerNow = dr(GetColumnName(EnumColumns.ServerNow))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.LockStatus))) Then ClientsItemsLock.LockStatus = dr(GetColumnName(EnumColumns.LockStatus))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Remarks))) Then ClientsItemsLock.Remarks = dr(GetColumnName(EnumColumns.Remarks))

                        If Not IsDBNull(dr(GetColumnName(EnumColumns.LockValidTill))) Then ClientsItemsLock.LockValidTill = dr(GetColumnName(EnumColumns.LockValidTill))

                    End If
                    ' These close calls run only when no exception was thrown; on failure the
                    ' enclosing Using blocks still dispose the command and the connection.
                    dr.Close()
                    dr = Nothing
                    con.Close()
                Catch ex As Exception
                    LogError(ex, " :: ClientsItemsLocks.LoadItem")
                    ClientsItemsLock = Nothing
                End Try
            End Using
        End Using

        ' A failed load stores Nothing here too, so a later per-column getter reloads from the
        ' database instead of returning values from an older record.
        If UpdateInternalObj Then DataObj = ClientsItemsLock
        Return ClientsItemsLock
    End Function

#End Region

#Region "         -------  Save Data  ----------"

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial, writing every
    ''' column except ServerNow and Serial. On success the SaveResult carries the new or existing
    ''' Serial. SQL Server error 2601 is reported as SavedBefore, any other failure as Error_, both
    ''' with Nothing for the serial. Failures are logged and returned, not thrown, also inside a
    ''' caller's transaction. The affected row count is not checked, so an update of a Serial that
    ''' has no row still reports Success.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal ClientID As Integer, ByVal ItemCode As Integer, ByVal Store As Integer, ByVal QTY As Decimal, ByVal PackSize As Decimal, ByVal PackCode As Integer, ByVal Scode As Integer, ByVal LockStatus As Integer, ByVal Remarks As String, ByVal LockValidTill As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim res As New SaveResult()
        Dim Con As SqlConnection = Nothing
        Dim UseExistingTransetion As Boolean = False

        ' With a caller's transaction the method borrows its connection, already open while the
        ' transaction is pending, and never opens, closes or disposes it.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            UseExistingTransetion = True
        End If

        Dim sb As New System.Text.StringBuilder

        ' Example: Serial 0 builds Insert Into ClientsItemsLocks ([ClientID],...,[LockValidTill])
        ' Values (@ClientID,...,@LockValidTill) set @newcode=@@identity, so the identity the
        ' insert creates comes back through the output parameter; any other Serial builds an
        ' UPDATE of the same ten columns where Serial=@Serial.
        If Serial = 0 Then
            sb.Append("Insert Into ClientsItemsLocks ([").Append(GetColumnName(EnumColumns.ClientID)).Append("],[").Append(GetColumnName(EnumColumns.ItemCode)).Append("],[").Append(GetColumnName(EnumColumns.Store)).Append("],[").Append(GetColumnName(EnumColumns.QTY)).Append("],[").Append(GetColumnName(EnumColumns.PackSize)).Append("],[").Append(GetColumnName(EnumColumns.PackCode)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.LockStatus)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.LockValidTill)).Append("]) Values (@ClientID,@ItemCode,@Store,@QTY,@PackSize,@PackCode,@Scode,@LockStatus,@Remarks,@LockValidTill) set @newcode=@@identity")
        Else
            sb.Append("UPDATE ClientsItemsLocks SET [").Append(GetColumnName(EnumColumns.ClientID)).Append("]= @ClientID,[").Append(GetColumnName(EnumColumns.ItemCode)).Append("]= @ItemCode,[").Append(GetColumnName(EnumColumns.Store)).Append("]= @Store,[").Append(GetColumnName(EnumColumns.QTY)).Append("]= @QTY,[").Append(GetColumnName(EnumColumns.PackSize)).Append("]= @PackSize,[").Append(GetColumnName(EnumColumns.PackCode)).Append("]= @PackCode,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.LockStatus)).Append("]= @LockStatus,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,[").Append(GetColumnName(EnumColumns.LockValidTill)).Append("]= @LockValidTill where Serial=@Serial")
        End If

        Using cmd As New SqlCommand(sb.ToString, Con)
            sb = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                cmd.CommandTimeout = TimeOut
                ' One set of parameters serves both statements: the insert text never refers to
                ' @Serial and the update never sets @newcode. The names are built from
                ' GetColumnName, so they match the @ names written in the text only while those
                ' equal the column names.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.ClientID), ClientID)
                .AddWithValue("@" & GetColumnName(EnumColumns.ItemCode), ItemCode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Store), Store)
                .AddWithValue("@" & GetColumnName(EnumColumns.QTY), QTY)
                .AddWithValue("@" & GetColumnName(EnumColumns.PackSize), PackSize)
                .AddWithValue("@" & GetColumnName(EnumColumns.PackCode), PackCode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.LockStatus), LockStatus)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.LockValidTill), LockValidTill)
                ' Output parameter filled by set @newcode=@@identity after an insert; after an
                ' update it is left unset and never read.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            ' A command on a connection with a pending transaction has to be enlisted in that
            ' transaction, so the caller's transaction is attached before execution.
            If UseExistingTransetion Then cmd.Transaction = DBTrans
            Try
                If UseExistingTransetion = False Then Con.Open()
                cmd.ExecuteNonQuery()
                ' The identity is read only for an insert; for an update Serial already holds the
                ' row's key and is returned unchanged. Example: an insert that creates identity 57
                ' finishes with 57.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If UseExistingTransetion = False Then Con.Close()

                res.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::ClientsItemsLocks.SaveData")
                ' 2601 is SQL Server's error for a duplicate key in a unique index, so an insert
                ' or update that repeats a uniquely indexed value is reported as SavedBefore
                ' rather than Error_.
                If ex.Number = 2601 Then
                    res.Finish(Nothing, Result.SavedBefore, "")
                Else
                    res.Finish(Nothing, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ClientsItemsLocks.SaveData")
                res.Finish(Nothing, Result.Error_, "")
            Finally
                ' Disposes only a connection this method created; the connection of a caller's
                ' transaction stays open for the caller's next command.
                If UseExistingTransetion = False Then Con.Dispose()
            End Try

        End Using
        Return res
    End Function


#End Region

#Region "        -------- Delete Item -----------"

    ''' <summary>
    ''' Deletes the row with this Serial. A Serial with no row still gives Success, because the
    ''' affected row count is not checked. Without a transaction a failure is logged and returned as
    ''' Error_; inside a caller's transaction it is logged and a new Exception is thrown, so batch
    ''' callers such as DeleteSomeItems and UpdateDataTbl stop and roll back.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteClientsItemsLock
        ' Starts as Error_, the enum's zero value; only a completed ExecuteNonQuery changes it to
        ' Success.
        Dim Res As New EnumDeleteClientsItemsLock()
        Dim Con As SqlConnection = Nothing
        Dim myTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            myTrans = True
        End If

        Using cmd As New SqlCommand("DELETE FROM ClientsItemsLocks WHERE Serial=@Serial", Con)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                cmd.CommandTimeout = TimeOut
                .AddWithValue("@Serial", Serial)

            End With
            Try
                If myTrans Then
                    cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If

                cmd.ExecuteNonQuery()

                If Not myTrans Then Con.Close()
                Res = EnumDeleteClientsItemsLock.Success
            Catch ex As Exception
                LogError(ex, " ::ClientsItemsLocks.DeleteItem")
                ' The original exception is only logged; what reaches a transactional caller is a
                ' fresh Exception that says the delete failed but not why.
                If myTrans = True Then Throw (New Exception) Else Res = EnumDeleteClientsItemsLock.Error_
            Finally
                If myTrans = False Then Con.Dispose()
            End Try

        End Using

        Return Res
    End Function

    ''' <summary>
    ''' Deletes every listed Serial as one unit. Without a caller's transaction it opens a
    ''' connection, begins its own transaction, commits after the last delete and returns True, or
    ''' rolls back at the first failure and returns False. Inside a caller's transaction a failure
    ''' is logged and a new Exception is thrown, with rollback left to the caller. An empty list
    ''' deletes nothing and returns True; a Nothing list fails in the loop and takes the failure
    ''' path.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim Con As SqlConnection = Nothing

        Dim myTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            myTrans = True
        End If

        Try
            If myTrans = False Then
                Con.Open()
                ' DBTrans is ByRef, so the transaction started here is written back to the caller's
                ' variable during the call. It is set back to Nothing once committed or rolled back.
                DBTrans = Con.BeginTransaction
            End If

            ' Serials may repeat: the second delete of the same Serial finds no row but still
            ' counts as Success.
            For Each item In Serials
                ' Passing DBTrans makes DeleteItem run inside the same transaction, where it
                ' throws on failure; checking its result also turns any non-Success return into
                ' the same rollback path.
                If DeleteItem(item, DBTrans) <> EnumDeleteClientsItemsLock.Success Then Throw New Exception
            Next

            If myTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If

            Res = True
        Catch ex As Exception
            LogError(ex, " ::ClientsItemsLocks.DeleteSomeItems")
            Res = False
            ' For a caller's transaction the Throw leaves at once, so the statements after it do
            ' not run and the caller's DBTrans and connection stay as they were, still pending,
            ' for the caller to roll back. Otherwise the method's own transaction, if it was
            ' begun, is rolled back, and the statements below clear the variable and dispose the
            ' private connection.
            If myTrans = True Then Throw (New Exception) Else If IsNothing(DBTrans) = False Then DBTrans.Rollback()
            DBTrans = Nothing
            Con.Dispose()
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Deletes every row the filters match: the matching Serials are first read with GetDataTable,
    ''' on DBTrans when one is given, and then passed to the list overload, which does the
    ''' transaction handling. Without a caller's transaction the read happens before, and outside,
    ''' the delete transaction. A failed read without a transaction leaves the DataSet with no
    ''' tables and returns False; no matching rows give an empty list and True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim MyCols As New List(Of EnumColumns)
        MyCols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Only Serial is selected; the blank optional arguments leave paging, top count, sorting,
        ' random order and grouping off.
        Dim Ds As DataSet = GetDataTable(MyCols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each row As DataRow In Ds.Tables(0).Rows
            ' Each value is read from the Serial column by name, which the select list above makes
            ' sure is present.
            Serials.Add(row(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(Serials, DBTrans) Then Res = True
        Return Res
    End Function

#End Region

#Region "       ---------- Get Data Table Methods -----------"

    ''' <summary>
    ''' Builds one select over ClientsItemsLocks from the requested columns, the Criteria filters,
    ''' grouping and sort order, fills a DataSet and names its tables d0, d1 and so on. Without
    ''' paging there is one table, limited by top ResultsCount when that is positive. With RowNumber
    ''' enabled the select becomes a common table expression numbered by Row_number, and the batch
    ''' returns two tables: the rows whose RowNumber lies in the range, and one RowsCount with the
    ''' total before paging. A failure is logged; outside a transaction the DataSet then has no
    ''' tables, inside one a new Exception with the error text is thrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sb As New System.Text.StringBuilder
        Dim P As New List(Of SqlParameter)

        Dim GetRowNumbers As Boolean = False

        ' Paging is active only when a RangeInfo is given and its Enable is set; otherwise
        ' RowNumber is ignored entirely.
        If IsNothing(RowNumber) = False AndAlso RowNumber.Enable Then GetRowNumbers = True

        With sb
            If GetRowNumbers Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Top is added here only in the plain form; in the paged form it goes on the outer
                ' select, after the range has picked the rows. Example: ResultsCount 10 gives
                ' select  top 10 followed by the columns.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            For Each col As EnumColumns In Cols
                ' AllColumns is matched by its name and becomes *; every other column is written
                ' unbracketed through GetColumnName. Each entry is followed by a comma, which the
                ' paged form keeps in front of Row_number and the plain form removes below.
                If col.ToString = "AllColumns" Then
                    .Append("*").Append(",")
                Else
                    .Append(GetColumnName(col)).Append(",")
                End If
            Next

            If GetRowNumbers Then
                .Append("Row_number() over ( order by ")
                Dim OrderOK As Boolean = True

                If IsNothing(SortColumns) = False Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with ' order by '; cutting that
                        ' prefix leaves only the column list for the over clause. Example: Store
                        ' descending then Serial gives [Store] desc,[Serial], followed by ,newid()
                        ' when RandomResults is set.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        OrderOK = False
                    End If
                Else
                    OrderOK = False
                End If

                ' With no sort columns the numbering falls back to serial. A grouped select can
                ' only order by grouped columns, so serial is chosen only when there is no group
                ' by or the group by includes Serial.
                If OrderOK = False Then  'set serial as default for sorting
                    Dim Names() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For i1 As Integer = 0 To Names.Length - 1
                        If Names(i1).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderOK = True
                            Exit For
                        End If
                    Next

                    ' EnumColumns contains Serial, so the loop above succeeds unless a group by
                    ' leaves serial out. This fallback runs only then.
                    If OrderOK = False Then .Append(GetColumnName(Cols(0)))
                End If
                ' The row number column is named RowNumber; the outer select filters and orders on
                ' that name.
                .Append(") as 'RowNumber'")
            Else
                ' In the plain form this drops the comma left after the last column.
                .Remove(.Length - 1, 1)
            End If

            ' The fixed Serial<>0 condition lets Getfilters open every criterion with its own and
            ' or or, and with no filters the where clause is still complete.
            .Append(" From [ClientsItemsLocks] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds its SqlParameter objects to P, and they are moved onto the command
            ' below.
            .Append(Getfilters(Filters, P))

            ' Grouped columns are written unbracketed and comma-separated; as SQL Server requires
            ' for a group by, Cols must then hold only grouped columns.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each item As EnumColumns In GroupBy
                    .Append(GetColumnName(item)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            ' In the plain form the order by, random order included, ends the statement.
            If GetRowNumbers = False Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' tmp captures the text so far, from 'with tbl as (' up to ')select ', so the same
                ' common table expression can be repeated for the count statement appended below.
                Dim tmp As String = .ToString

                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' The range ends are converted with CInt and written as literals. Example:
                ' FromValue 21 and ToValue 40 give where RowNumber between 21 and 40, the second
                ' page of 20 rows.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                .Append(" order by RowNumber")
                ' The semicolon starts a second statement in the same batch, so Fill produces a
                ' second table with the total count. Example: 135 matching rows and the range 21
                ' to 40 give d0 with 20 rows and d1 with RowsCount 135.
                .Append(";").Append(tmp).Append(" count(*) as RowsCount from tbl")
                tmp = Nothing
            End If
        End With
        Dim ds As New DataSet("D")
        Dim Con As SqlConnection = Nothing
        ' Reads run on the caller's transaction when one is given, so they see its uncommitted
        ' changes, and the connection is left open for the caller.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(sb.ToString, Con)
            sb = Nothing
            cmd.CommandTimeout = TimeOut
            ' The parameters are moved onto this command and the list is cleared, since a
            ' SqlParameter can belong to only one parameter collection at a time.
            If P.Count > 0 Then
                For Each item In P
                    cmd.Parameters.Add(item)
                Next
                P.Clear()
            End If
            P = Nothing

            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans

            Using da As New SqlDataAdapter(cmd)
                Try
                    ' Fill opens and closes a connection it finds closed, which is why no Open
                    ' call is needed when there is no transaction.
                    da.Fill(ds)

                    For i As Integer = 0 To ds.Tables.Count - 1
                        ' Tables are renamed d0, d1 in result order, so callers can find the page
                        ' and the count by name.
                        ds.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    LogError(ex, " ::ClientsItemsLocks.GetDataTable")
                    ' Outside a transaction the error is swallowed and a DataSet without tables is
                    ' returned; DeleteSomeItems and GetListDataObj notice the failure through that
                    ' missing table.
                    If IsNothing(DBTrans) = False Then
                        Throw (New Exception(ex.ToString))
                    End If
                End Try
            End Using
        End Using

        Return ds
    End Function

    ''' <summary>
    ''' Writes a DataTable's pending changes back: Added rows are inserted and get their new
    ''' identity in the Serial column, Modified rows are updated by PrimaryColumn, Deleted rows are
    ''' removed through DeleteItem by their original Serial, and rows in any other state are
    ''' skipped. Only the listed Columns are written, and each must be a table column named as
    ''' GetColumnName returns. Everything runs in one transaction, the method's own or the caller's;
    ''' AcceptChanges is not called, so row states stay as they were.
    ''' </summary>
    Public Function UpdateDataTbl(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim stRes As Boolean = False

        ' Example: Columns ClientID and QTY give Insert Into ClientsItemsLocks ([ClientID],[QTY])
        ' values (@ClientID,@QTY); set @newcode=@@identity. sbValues puts commas only between
        ' items, while the column list gets a trailing comma that is removed after the loop.
        Dim strInsertCmd As New StringBuilder("Insert Into ClientsItemsLocks (")
        Dim sbValues As New StringBuilder
        With sbValues
            For Each item In Columns
                strInsertCmd.Append("[").Append(GetColumnName(item)).Append("]").Append(",")
                If .Length <> 0 Then .Append(",")
                .Append("@").Append(GetColumnName(item))
            Next
            strInsertCmd.Remove(strInsertCmd.Length - 1, 1)
            strInsertCmd.Append(") values (").Append(.ToString).Append("); set @newcode=@@identity")
        End With

        ' Update text for the same columns, keyed by PrimaryColumn. Example: Columns QTY with
        ' primary Serial give Update ClientsItemsLocks set QTY=@QTY where Serial=@Serial.
        Dim strUpdatecmd As New StringBuilder("Update ClientsItemsLocks set ")
        With strUpdatecmd
            For Each item In Columns
                .Append(GetColumnName(item)).Append("=@").Append(GetColumnName(item)).Append(",")
            Next
            .Remove(.Length - 1, 1)
            .Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        End With

        Dim Con As SqlConnection = Nothing
        Dim MyTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            MyTrans = True
        End If

        Using cmd As New SqlCommand("", Con)
            Try
                If MyTrans = False Then
                    Con.Open()
                    ' As in DeleteSomeItems, a transaction started here is written back to the
                    ' caller's variable and set back to Nothing once finished.
                    DBTrans = Con.BeginTransaction
                End If
                ' Every command here runs on DBTrans, either the caller's or the one just begun,
                ' so all rows commit or roll back together.
                cmd.Transaction = DBTrans

                ' Rows are processed in table order, and a failure part-way through rolls back the
                ' rows already written in this call.
                For Each row As DataRow In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then
                                cmd.CommandText = strInsertCmd.ToString
                            Else
                                cmd.CommandText = strUpdatecmd.ToString
                            End If

                            With cmd.Parameters
                                cmd.CommandTimeout = TimeOut
                                ' The one command object is reused for every insert and update, so
                                ' its parameters are cleared for each row.
                                .Clear()
                                For Each item In Columns
                                    ' Values are read by column name from the row's current
                                    ' version; a DBNull value in the row is sent as a SQL null.
                                    .AddWithValue("@" & GetColumnName(item), row(GetColumnName(item)))
                                Next
                                If row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key value also comes from the current version, so a
                                    ' Modified row whose key was itself changed is matched by its
                                    ' new key value.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            cmd.ExecuteNonQuery()

                            ' The identity from @newcode goes into the row's Serial column
                            ' whatever PrimaryColumn is, so an Added row needs a Serial column to
                            ' receive it; the row stays in the Added state.
                            If row.RowState = DataRowState.Added Then row(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A Deleted row's current values can no longer be read, so its Serial
                            ' is taken from the Original version. DeleteItem runs on the same
                            ' transaction and throws on failure, which sends the batch to the
                            ' rollback below.
                            DeleteItem(row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next

                If MyTrans = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If

                stRes = True
            Catch ex As Exception
                LogError(ex, " ::ClientsItemsLocks.UpdateDataTbl")
                stRes = False
                ' Same rule as in DeleteSomeItems: a caller's transaction gets a new Exception and
                ' is left pending for the caller, while the method's own transaction is rolled
                ' back, the caller's variable cleared and the connection disposed.
                If MyTrans = True Then Throw New Exception Else If IsNothing(DBTrans) = False Then DBTrans.Rollback()
                DBTrans = Nothing
                Con.Dispose()
            End Try
        End Using

        Return stRes
    End Function

    ''' <summary>
    ''' Sets the given columns to the given values on every row the filters match, in one UPDATE
    ''' statement; with no filters every row with a nonzero Serial is updated. A failure is logged
    ''' and returns False, also inside a caller's transaction, where nothing is thrown. True means
    ''' only that the statement ran, not that any row changed.
    ''' </summary>
    Public Function UpdateData(ByVal Columns As List(Of ColumnsData), ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim res As Boolean = False

        Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
        Dim P As New List(Of SqlParameter)

        With sb
            For Each item In Columns
                ' Value parameters get the suffix Value so they stay distinct from the filter
                ' parameters of Getfilters, which use the bare column name for text and add Key,
                ' From or To for other types. Example: setting Remarks while filtering on Remarks
                ' gives Remarks=@RemarksValue, and the filter's parameter is @Remarks.
                .Append(GetColumnName(item.Column)).Append("=@").Append(GetColumnName(item.Column)).Append("Value,")
            Next
            .Remove(.Length - 1, 1)
            .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            .Append(Getfilters(Filters, P))
        End With

        Dim Con As SqlConnection = Nothing
        Dim UseExistingTransetion As Boolean = False

        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            UseExistingTransetion = True
        End If

        Using cmd As New SqlCommand(sb.ToString, Con)
            sb = Nothing
            cmd.CommandTimeout = TimeOut
            If P.Count > 0 Then
                For Each item In P
                    cmd.Parameters.Add(item)
                Next
                P.Clear()
            End If
            P = Nothing

            With cmd.Parameters
                For Each item In Columns
                    ' AddWithValue infers each parameter's SQL type from the runtime type of its
                    ' Value.
                    .AddWithValue("@" & GetColumnName(item.Column) & "Value", item.Value)
                Next
            End With

            If UseExistingTransetion Then cmd.Transaction = DBTrans

            Try
                If UseExistingTransetion = False Then Con.Open()
                cmd.ExecuteNonQuery()
                If UseExistingTransetion = False Then Con.Close()
                res = True
            Catch ex As Exception
                LogError(ex, " ::ClientsItemsLocks.UpdateData")
                res = False
            Finally
                If UseExistingTransetion = False Then Con.Dispose()
            End Try

        End Using

        Return res
    End Function

#End Region

#Region "         --------- Get List  -----------"

    ''' <summary>
    ''' Runs GetDataTable with the same arguments, without random order or a transaction, and turns
    ''' each row of the first table into a ClientsItemsLockinfo. Only fields for columns listed by
    ''' name in Cols are filled; the others keep their defaults, and a RowNumber column is ignored.
    ''' If the query failed, the first table does not exist, the resulting exception is caught and
    ''' Nothing is returned.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ClientsItemsLockinfo)
        Dim StLst As New List(Of ClientsItemsLockinfo)
        Try
            For Each row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ClientsItemsLock As New ClientsItemsLockinfo

                For Each col In Cols
                    Select Case col
                        Case EnumColumns.ClientID
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.ClientID = row(GetColumnName(col))
                        Case EnumColumns.ItemCode
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.ItemCode = row(GetColumnName(col))
                        Case EnumColumns.Store
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.Store = row(GetColumnName(col))
                        Case EnumColumns.QTY
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.QTY = row(GetColumnName(col))
                        Case EnumColumns.PackSize
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.PackSize = row(GetColumnName(col))
                        Case EnumColumns.PackCode
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.PackCode = row(GetColumnName(col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.Scode = row(GetColumnName(col))
                        Case EnumColumns.ServerNow
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.ServerNow = row(GetColumnName(col))
                        Case EnumColumns.LockStatus
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.LockStatus = row(GetColumnName(col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.Remarks = row(GetColumnName(col))
                        Case EnumColumns.LockValidTill
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.LockValidTill = row(GetColumnName(col))
                        Case EnumColumns.Serial
                            If Not IsDBNull(row(GetColumnName(col))) Then ClientsItemsLock.Serial = row(GetColumnName(col))
                    End Select
                Next
                StLst.Add(ClientsItemsLock)
            Next

        Catch ex As Exception
            LogError(ex, " :: ClientsItemsLocks.GetListDataObj")
            StLst = Nothing
        End Try

        Return StLst
    End Function


#End Region

#Region "                  "

    ''' <summary>
    ''' Copies the arguments into a new ClientsItemsLockinfo without touching the database or the
    ''' cache; unlike SaveData it takes ServerNow, and Serial comes last.
    ''' </summary>
    Function GetObject(ByVal ClientID As Integer, ByVal ItemCode As Integer, ByVal Store As Integer, ByVal QTY As Decimal, ByVal PackSize As Decimal, ByVal PackCode As Integer, ByVal Scode As Integer, ByVal ServerNow As Date, ByVal LockStatus As Integer, ByVal Remarks As String, ByVal LockValidTill As Integer, ByVal Serial As Integer) As ClientsItemsLockinfo
        Dim Inst As New ClientsItemsLockinfo
        With Inst
            .ClientID = ClientID
            .ItemCode = ItemCode
            .Store = Store
            .QTY = QTY
            .PackSize = PackSize
            .PackCode = PackCode
            .Scode = Scode
            .ServerNow = ServerNow
            .LockStatus = LockStatus
            .Remarks = Remarks
            .LockValidTill = LockValidTill
            .Serial = Serial
        End With
        Return Inst
    End Function

#End Region

#Region "                  -- Properties Managment --------"

#Region "              -------ClientID Property Features -------"

    ''' <summary>
    ''' All the per-column properties below follow this pattern. Get returns the cached value if
    ''' the cache holds Serial, otherwise calls LoadItem(Serial), which also fills the cache. If
    ''' that load fails, LoadItem returns Nothing and the getter throws an exception naming it. Set
    ''' with UpdateDB updates only this column for Serial. Inside a caller's transaction a failure
    ''' throws a new Exception that carries it; otherwise it is logged and then thrown the same
    ''' way. With UpdateInternalObj the cache, if it holds Serial, takes the value once the database
    ''' write succeeded.
    ''' </summary>
    Public Property ClientID(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' A read for a different Serial goes through LoadItem with its default
            ' UpdateInternalObj and so replaces the cache. Example: reading ClientID of 5, then of
            ' 9, then of 5 again runs three loads.
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.ClientID
            Return CheckLoaded(LoadItem(Serial), Serial).ClientID
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.ClientID)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                ' Only the new value is a parameter; Serial, an Integer, is appended to the text
                ' as digits. Example: Serial 12 gives Update ClientsItemsLocks set
                ' [ClientID]=@ClientID where Serial=12.
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.ClientID") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            ' With UpdateDB False this is the setter's only effect: the cache alone changes, and
            ' the database keeps its old value until something else writes it.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.ClientID = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- ItemCode Property Features -------"

    Public Property ItemCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.ItemCode
            Return CheckLoaded(LoadItem(Serial), Serial).ItemCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.ItemCode)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.ItemCode") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.ItemCode = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- Store Property Features -------"

    Public Property Store(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Store
            Return CheckLoaded(LoadItem(Serial), Serial).Store
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Store)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.Store") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Store = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- QTY Property Features -------"

    Public Property QTY(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.QTY
            Return CheckLoaded(LoadItem(Serial), Serial).QTY
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.QTY)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.QTY") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.QTY = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- PackSize Property Features -------"

    Public Property PackSize(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.PackSize
            Return CheckLoaded(LoadItem(Serial), Serial).PackSize
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.PackSize)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.PackSize") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.PackSize = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- PackCode Property Features -------"

    Public Property PackCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.PackCode
            Return CheckLoaded(LoadItem(Serial), Serial).PackCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.PackCode)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.PackCode") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.PackCode = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- Scode Property Features -------"

    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Scode)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.Scode") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- ServerNow Property Features -------"

    ''' <summary>
    ''' SaveData never writes ServerNow; this setter, UpdateData and UpdateDataTbl write it only
    ''' when asked to.
    ''' </summary>
    Public Property ServerNow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.ServerNow
            Return CheckLoaded(LoadItem(Serial), Serial).ServerNow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.ServerNow)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.ServerNow") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.ServerNow = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- LockStatus Property Features -------"

    ''' <summary>
    ''' Holds an Integer rather than an EnumLockStatus; GetLockedItems_DataTable compares this
    ''' column with CInt of an EnumLockStatus value, for example 1 for Locked.
    ''' </summary>
    Public Property LockStatus(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.LockStatus
            Return CheckLoaded(LoadItem(Serial), Serial).LockStatus
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.LockStatus)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.LockStatus") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.LockStatus = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- Remarks Property Features -------"

    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A cached Remarks loaded from a null column is an empty string, the field default,
            ' not Nothing.
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Remarks
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.Remarks") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

#End Region

#Region "              ------- LockValidTill Property Features -------"

    ''' <summary>
    ''' An Integer that GetLockedItems_DataTable compares with the value getdatex returns for the
    ''' current time, so its expiry filters only work while values are stored in that same form.
    ''' </summary>
    Public Property LockValidTill(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.LockValidTill
            Return CheckLoaded(LoadItem(Serial), Serial).LockValidTill
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.LockValidTill)

                Dim sb As New System.Text.StringBuilder("Update ClientsItemsLocks set ")
                sb.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim myTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    myTrans = True
                End If

                Using cmd As New SqlCommand(sb.ToString, Con)
                    sb = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If myTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If myTrans = False Then Con.Close()
                    Catch ex As Exception
                        If myTrans = True Then Throw New Exception(ex.Message, ex) Else LogError(ex, " ::ClientsItemsLocks.LockValidTill") : Throw New Exception(ex.Message, ex)
                    Finally
                        If myTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.LockValidTill = value
            End If
        End Set
    End Property

#End Region
#End Region

#Region "                 ---  Data Reader Methods -------------"

    ''' <summary>
    ''' Gives the name used both in SQL text and as the DataRow column name. AllColumns and
    ''' NoColumnName give an empty string; a value outside the enum, such as a cast integer, gives
    ''' its number as text through ToString.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.ClientID
                Return "ClientID"
            Case EnumColumns.ItemCode
                Return "ItemCode"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.QTY
                Return "QTY"
            Case EnumColumns.PackSize
                Return "PackSize"
            Case EnumColumns.PackCode
                Return "PackCode"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.ServerNow
                Return "ServerNow"
            Case EnumColumns.LockStatus
                Return "LockStatus"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.LockValidTill
                Return "LockValidTill"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.NoColumnName
                Return ""
            Case EnumColumns.AllColumns
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds ' order by [A] desc,[B]' from the sort list and, with RandomResults, ends it with
    ''' newid(), so rows with equal sort values come back in random order; random alone gives '
    ''' order by newid() '. No sort and no random give an empty string, so nothing is appended.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New System.Text.StringBuilder
        With sb
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each item In SortCols
                    .Append("[").Append(GetColumnName(item.Column)).Append("]").Append(IIf(item.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                ' sb.Length tells whether sort columns were written, so newid() is either joined
                ' to them with a comma or starts its own order by.
                If sb.Length > 0 Then .Append(",").Append("newid()") Else .Append(" order by newid() ")
            End If
        End With

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Turns each Criteria into SQL text that follows the fixed where condition, adding a
    ''' SqlParameter to PList for every text, range and generic value. Per criterion the order is:
    ''' connector, open bracket, the Contains prefix, column name, operator text from GetOperation,
    ''' value, the Contains closing parenthesis, close bracket. A bracket spanning several criteria
    ''' comes from one criterion with OpenBracket and a later one with CloseBracket. A Nothing list
    ''' gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb As New System.Text.StringBuilder
        If IsNothing(Filters) = False Then
            Dim ParamName As String
            ' Names handed out in this call, so two criteria on the same column get different
            ' parameter names.
            Dim ParamsNames As New List(Of String)
            ParamName = ""

            With sb
                Dim AddCriteria As Boolean = True
                For Each item As Criteria In Filters
                    AddCriteria = True
                    ' A range criterion whose RangeInfo is disabled is skipped completely, its
                    ' connector and brackets included.
                    If item.DataType = EnumDataType.RangeValues AndAlso IsNothing(item.KeyValue) = False Then
                        AddCriteria = DirectCast(item.KeyValue, RangeInfo).Enable
                    End If
                    If AddCriteria = False Then
                        Continue For
                    End If

                    Select Case item.ConditionType
                        Case EnumCondition_And_Or.And_
                            .Append(" and ")
                        Case EnumCondition_And_Or.OR_
                            .Append(" or ")
                        Case EnumCondition_And_Or.Empty_
                    End Select

                    Select Case item.Position
                        Case EnumConditionPosition.OpenBracket
                            .Append("(")
                    End Select

                    Select Case item.Operation
                        Case EnumOperation.Contains
                            ' For Contains the operator text is written before the column and
                            ' followed by '('; the column, ', ', the parameter and ')' come after
                            ' it.
                            .Append(GetOperation(item.Operation)).Append("(")
                    End Select

                    Select Case item.ColName
                        ' NoColumnName writes no column, so the criterion starts with its operator
                        ' or value alone.
                        Case EnumColumns.NoColumnName
                        Case Else
                            .Append(GetColumnName(item.ColName))
                    End Select

                    Select Case item.Operation
                        Case EnumOperation.Contains
                            .Append(", ")
                        ' NO_Operation writes nothing between the column and the value.
                        Case EnumOperation.NO_Operation
                        Case Else
                            .Append(GetOperation(item.Operation))
                    End Select

                    Select Case item.DataType
                        Case EnumDataType.Txt
                            ParamName = GetSqlParameterName(ParamsNames, GetColumnName(item.ColName))
                            Select Case item.Operation
                                Case EnumOperation.Contains
                                    ' Contains values are first rewritten by GetSearchQuery. KeyValue
                                    ' must not be Nothing for Txt, because ToString is called on it.
                                    PList.Add(New System.Data.SqlClient.SqlParameter("@" & ParamName, GetSearchQuery(item.KeyValue.ToString, item.ContainsType)))
                                Case Else
                                    PList.Add(New System.Data.SqlClient.SqlParameter("@" & ParamName, item.KeyValue.ToString))
                            End Select
                            ' Like values are wrapped as '%'+@p+'%'. A Remarks Like criterion with
                            ' "abc" writes Remarks like '%'+@Remarks+'%', with @Remarks = abc.
                            If item.Operation = EnumOperation.Like_ Then .Append("'%'+@").Append(ParamName).Append("+'%'") Else .Append("@").Append(ParamName)
                        ' The list is written into the text by GetSerialsStrFromList rather than
                        ' sent as a parameter.
                        Case EnumDataType.ListOfInteger
                            .Append(GetSerialsStrFromList(item.KeyValue))
                        Case EnumDataType.Int
                            ' Int values are written as literals after CInt, not as parameters,
                            ' and a DBNull KeyValue writes the word null. Example: a Store
                            ' criterion with 3 writes Store, the operator text and 3.
                            If IsDBNull(item.KeyValue) Then .Append("null") Else .Append(CInt(item.KeyValue))
                        Case EnumDataType.RangeValues
                            If AddCriteria Then
                                Dim tmp As RangeInfo = DirectCast(item.KeyValue, RangeInfo)
                                ' Range parameters are named from the column plus From and To.
                                ' Example: a QTY range from 5 to 10 adds @QTYFrom = 5 and @QTYTo =
                                ' 10 and writes @QTYFrom And @QTYTo after the operator text.
                                Dim FromParamName As String = GetSqlParameterName(ParamsNames, GetColumnName(item.ColName) & "From")
                                Dim ToParamName As String = GetSqlParameterName(ParamsNames, GetColumnName(item.ColName) & "To")
                                PList.Add(New System.Data.SqlClient.SqlParameter("@" & FromParamName, tmp.FromValue))
                                PList.Add(New System.Data.SqlClient.SqlParameter("@" & ToParamName, tmp.ToValue))
                                sb.Append("@").Append(FromParamName).Append(" And @").Append(ToParamName)
                                tmp = Nothing
                            End If
                        ' No_DATA writes no value and adds no parameter.
                        Case EnumDataType.No_DATA
                        Case Else
                            ' Any other data type passes KeyValue through unchanged as a parameter
                            ' named after the column plus Key, for example @StoreKey.
                            ParamName = GetSqlParameterName(ParamsNames, GetColumnName(item.ColName) & "Key")
                            PList.Add(New System.Data.SqlClient.SqlParameter("@" & ParamName, item.KeyValue))
                            .Append("@").Append(ParamName)
                    End Select

                    Select Case item.Operation
                        Case EnumOperation.Contains
                            .Append(")")
                    End Select

                    Select Case item.Position
                        Case EnumConditionPosition.CloseBracket
                            .Append(")")
                    End Select
                Next
            End With

        End If
        Return sb.ToString

    End Function

    ''' <summary>
    ''' Returns ColName, or ColName with as many 1s appended as needed to find a name not yet in
    ''' ParamsNames, and records the name it returns. Example: three text criteria on Store get
    ''' Store, Store1 and Store11.
    ''' </summary>
    Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim CurrentParName As String = ColName
        If ParamsNames.Contains(ColName) Then
            CurrentParName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If

        Return CurrentParName
    End Function

    ''' <summary>
    ''' Turns a search string into a word query for a Contains criterion. Words are split on
    ''' spaces and joined with " And " or " Or " by ContainsType, or with nothing for any other
    ''' value. Words inside a double-quoted phrase are joined with " near " instead. With And_, the
    ''' input "ab cd" ef (quotes included) becomes "ab near cd" And ef. Repeated spaces give no
    ''' empty words.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim res As New StringBuilder
        Dim i As Integer
        Dim AddingPhases As Boolean = False 'add quoted string as single word
        ' Splits only on the space character and drops empty pieces; tabs and other whitespace
        ' stay inside words.
        Dim Parts() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        With res
            For i = 0 To Parts.Length - 1
                If i <> 0 Then
                    If AddingPhases Then
                        ' Inside a phrase, a quote mark that stands alone as a word gets no near
                        ' on either side.
                        If Parts(i - 1) <> """" And Parts(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                            Case Else

                        End Select
                    End If
                End If

                ' Counts double quotes in the word by comparing its length with and without them;
                ' an odd count opens or closes a phrase. The toggle happens after the separator
                ' was chosen, so the word that opens a phrase is still joined by And or Or, and
                ' the word that closes it by near.
                If (Parts(i).Length - Parts(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If AddingPhases Then
                        AddingPhases = False
                    Else
                        AddingPhases = True
                    End If
                End If

                res.Append(Parts(i))
            Next
        End With
        Return res.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits, each with at most one
    ''' surrounding space on either side, then collapses whitespace runs to one space and trims.
    ''' Matching ignores case and keeps to word boundaries. Example: 'The red box of 5' becomes 'red
    ''' box'.
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Dim noiseWords As String
        Dim cleanString As String
        noiseWords = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        cleanString = System.Text.RegularExpressions.Regex.Replace(s, noiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        cleanString = System.Text.RegularExpressions.Regex.Replace(cleanString, "\s+", " ")
        Return cleanString.Trim
    End Function

#End Region

#Region "            ---   Dispose Methods ------"

    ''' <summary>
    ''' Makes repeated Dispose calls clear the cache only once; the cached record is all this class
    ''' releases.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing

        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "           ----  Special Functions ------"


    ''' <summary>
    ''' Holder for one row, with one field per column. Serial 0 marks a record not yet stored, as
    ''' SaveData's insert rule expects, and Remarks starts as an empty string, so a null database
    ''' value reads as empty.
    ''' </summary>
    Public Class ClientsItemsLockinfo
        Public ClientID As Integer
        Public ItemCode As Integer
        Public Store As Integer
        Public QTY As Decimal
        Public PackSize As Decimal
        Public PackCode As Integer
        Public Scode As Integer
        Public ServerNow As Date
        Public LockStatus As Integer
        Public Remarks As String = ""
        Public LockValidTill As Integer
        Public Serial As Integer
    End Class

    ''' <summary>
    ''' One condition for Getfilters. The parameterless constructor leaves each field at its
    ''' default, with KeyValue a new plain Object rather than Nothing; the other constructor
    ''' defaults to an And_ connector, no brackets, and And_ word joining for Contains.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = New EnumColumns
        Public DataType As EnumDataType = New EnumDataType
        ''' <summary>
        ''' KeyValue must fit DataType: a RangeInfo for RangeValues, a value CInt accepts or DBNull
        ''' for Int, and a non-Nothing object for Txt, whose value is read with ToString.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = New EnumOperation
        Public ConditionType As EnumCondition_And_Or = New EnumCondition_And_Or
        Public Position As EnumConditionPosition = New EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub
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
    ''' Column and direction for GetSortQuery, which brackets the column name and adds desc when
    ''' IsDesc is set.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = New EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub

    End Class

    ''' <summary>
    ''' Pair of column and new value for UpdateData, which sends Value through a parameter named
    ''' after the column plus Value.
    ''' </summary>
    Public Class ColumnsData
        Public Column As EnumColumns
        Public Value As Object
        Public Sub New()

        End Sub
        Public Sub New(ByVal Column_ As EnumColumns, ByVal Value_ As Object)
            Column = Column_
            Value = Value_
        End Sub
    End Class

#End Region

#Region "       Lock Reports Methods --------"

    ''' <summary>
    ''' Report query over ClientsItemsLocks that adds one condition per active filter: ClientID_
    ''' above 0, a status other than Filter_ShowAll, the two expiry flags, an enabled booking range
    ''' on servernow_Datex, and nonzero store and item. With ShowExpired and ShowNonExpired both
    ''' false only locks valid until exactly today remain; with both true there is no date
    ''' condition. BookingDatexFilter_ must not be Nothing, since its Enable is read. Errors are
    ''' logged and give Nothing.
    ''' </summary>
    Public Function GetLockedItems_DataTable(ByVal ClientID_ As Integer, ByVal LockStatusFilter_ As EnumLockStatus, ByVal ShowNonExpired As Boolean, ByVal ShowExpired As Boolean, ByVal BookingDatexFilter_ As RangeInfo, ByVal storeID_ As Integer, ByVal ItemID_ As Integer) As DataTable
        ' The 1=1 condition lets every optional condition below start with and, whichever of them
        ' are present.
        Dim st As New StringBuilder("select * from ClientsItemsLocks where 1=1")

        With st
            If ClientID_ > 0 Then .Append(" and clientid=@clientid")
            If LockStatusFilter_ <> EnumLockStatus.Filter_ShowAll Then .Append(" and lockstatus=@lockstatus")
            ' Example: with only ShowNonExpired set, rows whose lockvalidtill is before today are
            ' dropped, and a lock valid until today still counts as not expired.
            If Not ShowExpired Then .Append(" and lockvalidtill>=@TodayX")
            If Not ShowNonExpired Then .Append(" and lockvalidtill<=@todayY")
            If BookingDatexFilter_.Enable Then .Append(" and servernow_Datex between @Fromdatex and @Todatex")
            If storeID_ <> 0 Then .Append(" and store=@storeid")
            If ItemID_ <> 0 Then .Append(" and itemcode=@itemcode")

        End With

        Try
            Using da As New SqlDataAdapter(st.ToString, ConStr)
                With da.SelectCommand.Parameters
                    If ClientID_ > 0 Then .AddWithValue("@clientid", ClientID_)
                    If LockStatusFilter_ <> EnumLockStatus.Filter_ShowAll Then .AddWithValue("@lockstatus", CInt(LockStatusFilter_))
                    ' Each today parameter calls getdatex(Now) on its own; the comparison uses
                    ' whatever value it returns for the current local time.
                    If Not ShowExpired Then .AddWithValue("@TodayX", SoftexEngine.Softex_Library_Variables_and_Routines.getdatex(Now))
                    If Not ShowNonExpired Then .AddWithValue("@TodayY", SoftexEngine.Softex_Library_Variables_and_Routines.getdatex(Now))
                    If BookingDatexFilter_.Enable Then
                        ' The range ends are converted with CInt, and between includes both of
                        ' them.
                        .AddWithValue("@fromdatex", CInt(BookingDatexFilter_.FromValue))
                        .AddWithValue("@todatex", CInt(BookingDatexFilter_.ToValue))
                    End If
                    If storeID_ <> 0 Then .AddWithValue("@storeid", storeID_)
                    If ItemID_ <> 0 Then .AddWithValue("@itemcode", ItemID_)

                End With
                Dim tbl As New DataTable("D")
                ' The adapter was built from the query text and ConStr, so it owns its connection,
                ' and Fill opens and closes it.
                da.Fill(tbl)
                Return tbl
            End Using
        Catch ex As Exception
            LogError(ex.ToString & " :: ClientsItemsLocks_DAO.GetLockedItems_DataTable")
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Returns a display label for a lock status in Arabic or English. Filter_ShowAll, and any
    ''' language with no case of its own, fall through to the shared not-specified keyword.
    ''' </summary>
    Public Shared Function GetLockStatusName(ByVal LockStatus_ As EnumLockStatus, ByVal ActiveLang_ As SoftexEngine.Languages) As String

        Select Case LockStatus_
            Case EnumLockStatus.Fullfiled
                Select Case ActiveLang_
                    Case SoftexEngine.Languages.Arabic_
                        Return "تم توريدها"
                    Case SoftexEngine.Languages.English
                        Return "Fullfiled"
                End Select

            Case EnumLockStatus.Locked
                Select Case ActiveLang_
                    Case SoftexEngine.Languages.Arabic_
                        Return "محجوزة"
                    Case SoftexEngine.Languages.English
                        ' In English, Locked is shown as Reserved and Unlocked as Cancelled.
                        Return "Reserved"
                End Select
            Case EnumLockStatus.Unlocked
                Select Case ActiveLang_
                    Case SoftexEngine.Languages.Arabic_
                        Return "تم إلغاء الحجز"
                    Case SoftexEngine.Languages.English
                        Return "Cancelled"
                End Select

        End Select

        Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified

    End Function

#End Region

End Class
