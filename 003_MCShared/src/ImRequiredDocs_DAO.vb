' Reads and writes rows of the ImRequiredDocs table through ImRequiredDocs_DAO, with
' ImRequiredDocInfo as the in-memory form of one row. LoadItem, GetDataTable and GetListDataObj
' read rows. SaveData, the Delete methods, UpdateDataTable and the per-column property setters
' write them. All SQL is built as text from GetColumnName, GetSortQuery and Getfilters, and filter
' values are mostly sent as parameters. Each writing method either opens its own connection or
' joins a transaction the caller passes as DBTrans, and that choice decides whether it commits,
' rolls back or throws. One cached row, DataObj, is shared by LoadItem and the column properties,
' so a property read after LoadItem for the same Serial costs no query.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' Each public method opens and disposes its own SqlConnection unless it is handed a transaction,
''' so an instance holds no open database resources between calls. The only state kept across calls
''' is the cached row in DataObj.
''' </summary>
Public Class ImRequiredDocs_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Cached copy of the last row loaded, changed by writes through the column properties.
    ''' All those properties share it, and use it only for its own Serial.
    ''' </summary>
    Private DataObj As ImRequiredDocInfo = Nothing
#Region "Constructor"
    ''' <summary>
    ''' The connection string given here is what every method without a caller transaction uses to
    ''' open its connection, read back as ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.new(_ConStr, _DBName)
    End Sub
#End Region
#Region "Enum of Table Columns"
    ''' <summary>
    ''' Every value except NoColumnName maps to a real column through GetColumnName. NoColumnName
    ''' maps to an empty name, and Getfilters uses it to write a criterion with no column part.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Contract
        Remarks
        Scode
        Servernow
        LC
        Duedate
        Movedate
        Status
        Opremarks
        DocName
        NoColumnName
    End Enum
#End Region
#Region "Constants of Enum"
#Region " EnumDeleteImRequiredDoc "
    ''' <summary>
    ''' Error_ is the first member and so the value 0, which is also what DeleteItem's result holds
    ''' before any assignment.
    ''' </summary>
    Public Enum EnumDeleteImRequiredDoc
        Error_  'Error in running Delete Query
        Success  'Item deleted successfully
    End Enum
#End Region
#End Region
#Region "Class of Databuffer"
    ''' <summary>
    ''' One row of the table. Numeric fields default to 0, Servernow to the default Date, and the
    ''' three string fields to an empty string, so a field that is not loaded, or was NULL in the
    ''' database, shows those values rather than Nothing.
    ''' </summary>
    Public Class ImRequiredDocInfo
        Public Serial As Integer
        Public Contract As Integer
        Public Remarks As String = ""
        Public Scode As Integer
        Public Servernow As Date
        Public LC As Integer
        Public Duedate As Integer
        Public Movedate As Integer
        Public Status As Integer
        Public Opremarks As String = ""
        Public DocName As String = ""

    End Class
#End Region
#Region "Class of Filters"
    ''' <summary>
    ''' One condition of a where clause, turned into SQL text by Getfilters. DataType chooses how
    ''' KeyValue is written: as a parameter, as an integer literal, as a list, or as a From/To pair.
    ''' ConditionType is the connector written before the condition, and Position adds an opening or
    ''' closing bracket around it.
    ''' </summary>
    Public Class Criteria
        Public ColName As New EnumColumns
        Public DataType As New EnumDataType
        Public KeyValue As Object = New Object
        Public Operation As New EnumOperation
        Public ConditionType As New EnumCondition_And_Or
        Public Position As New EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The defaults join with "and" and add no bracket. This fits the fixed "where
        ''' Serial&lt;&gt;0" that GetDataTable always writes before the filters, so the first
        ''' criterion needs a connector.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class
#End Region
#Region "Class of SortColumn"
    ''' <summary>
    ''' One ORDER BY item for GetSortQuery. When IsDescending is not given, the sort is ascending.
    ''' </summary>
    Public Class SortColumn
        Public Column As New EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class
#End Region
#Region "Functions and Subs for Table [ImRequiredDocs]"

#Region " LoadItem Function "
    ''' <summary>
    ''' Returns the row with the given Serial. When no row matches, it returns a fresh
    ''' ImRequiredDocInfo with Serial 0 and default fields. On a database error it returns Nothing.
    ''' Example: LoadItem(7) with no such row caches an object whose Serial is 0, so a later
    ''' Contract(7) read finds no match in the cache and queries again.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ImRequiredDocInfo
        Dim Result_o As New ImRequiredDocInfo
        Using cn As New SqlConnection(Me.ConStr)
            ' Selects every column, but only the columns named by EnumColumns are copied out
            ' below. The key is sent as the @Serial parameter.
            Using cmd As New SqlCommand("select * from [ImRequiredDocs] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    cn.Open()
                    Dim Reader As SqlDataReader
                    Reader = cmd.ExecuteReader
                    ' At most one row is read. If several rows shared a Serial, only the first one
                    ' returned would be used.
                    If Reader.Read() Then

                        ' Serial is copied from the argument and not from the reader. It is set
                        ' only when a row was found, which is what tells a found row from a
                        ' not-found one.
                        Result_o.Serial = Serial
                        ' Each column is copied only when it is not DBNull, so a NULL keeps the
                        ' field's default: 0, empty string or the default Date.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Contract))) Then Result_o.Contract = Reader(GetColumnName(EnumColumns.Contract))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Remarks))) Then Result_o.Remarks = Reader(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then Result_o.Scode = Reader(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then Result_o.Servernow = Reader(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.LC))) Then Result_o.LC = Reader(GetColumnName(EnumColumns.LC))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Duedate))) Then Result_o.Duedate = Reader(GetColumnName(EnumColumns.Duedate))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Movedate))) Then Result_o.Movedate = Reader(GetColumnName(EnumColumns.Movedate))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then Result_o.Status = Reader(GetColumnName(EnumColumns.Status))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Opremarks))) Then Result_o.Opremarks = Reader(GetColumnName(EnumColumns.Opremarks))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.DocName))) Then Result_o.DocName = Reader(GetColumnName(EnumColumns.DocName))

                    End If
                    ' The reader is closed before the connection. The Using blocks around this
                    ' code dispose both even when an exception skips these lines.
                    Reader.Close()
                    Reader = Nothing
                    cn.Close()
                Catch Err As Exception
                    LogError(Err, " :: ImRequiredDocs.LoadItem")
                    ' Nothing, not an empty object, signals a database error. That lets callers
                    ' tell an error from a row that was simply not found.
                    Result_o = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced even when the result is Nothing or an empty object. Pass False to
        ' read a row without disturbing the cached one.
        If UpdateInternalObj Then Me.DataObj = Result_o
        Return Result_o
    End Function
#End Region

#Region " SaveData Function "
    ''' <summary>
    ''' Inserts a new row when Serial is 0 and updates the row with that Serial otherwise. It writes
    ''' every column except Serial and Servernow. It returns a SaveResult holding the row's Serial
    ''' on success and 0 on failure. Errors are logged and reported through the result in both
    ''' modes, with or without a caller transaction, so nothing is thrown to the caller.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Contract As Integer, ByVal Remarks As String, ByVal Scode As Integer, ByVal LC As Integer, ByVal Duedate As Integer, ByVal Movedate As Integer, ByVal Status As Integer, ByVal Opremarks As String, ByVal DocName As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Result_o As New SaveResult
        Dim cn As SqlConnection = Nothing
        Dim UseExistsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(Me.ConStr)
        Else
            cn = DBTrans.Connection
            UseExistsTrans = True
        End If

        Dim SQL As New StringBuilder
        ' Serial 0 is the signal for a new row, because the table's Serial values are produced by
        ' the database on insert.
        If Serial = 0 Then
            ' The batch ends with "set @newcode=@@identity", which copies the identity value
            ' produced by this insert into the output parameter added below.
            SQL.Append("Insert Into ImRequiredDocs ([").Append(GetColumnName(EnumColumns.Contract)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.LC)).Append("],[").Append(GetColumnName(EnumColumns.Duedate)).Append("],[").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Opremarks)).Append("],[").Append(GetColumnName(EnumColumns.DocName)).Append("]) Values (@Contract,@Remarks,@Scode,@LC,@Duedate,@Movedate,@Status,@Opremarks,@DocName) set @newcode=@@identity")
        Else
            ' Every writable column is overwritten with the given arguments, so a caller changing
            ' one field must pass the current values of all the others.
            SQL.Append("UPDATE ImRequiredDocs SET [").Append(GetColumnName(EnumColumns.Contract)).Append("]= @Contract,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.LC)).Append("]= @LC,[").Append(GetColumnName(EnumColumns.Duedate)).Append("]= @Duedate,[").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status,[").Append(GetColumnName(EnumColumns.Opremarks)).Append("]= @Opremarks,[").Append(GetColumnName(EnumColumns.DocName)).Append("]= @DocName where Serial=@Serial")
        End If
        Using cmd As New SqlCommand(SQL.ToString, cn)
            SQL = Nothing
            cmd.CommandType = CommandType.Text

            With cmd.Parameters
                ' @Serial is added for inserts as well. The insert text never refers to it, so it
                ' is simply not used there.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Contract), Contract)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.LC), LC)
                .AddWithValue("@" & GetColumnName(EnumColumns.Duedate), Duedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Opremarks), Opremarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.DocName), DocName)
                ' The update text never sets @newcode, so this output parameter matters only when
                ' Serial is 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' With a caller's transaction, the command must be enlisted in it. The shared
            ' connection is already open, so it is neither opened nor closed here.
            If UseExistsTrans Then cmd.Transaction = DBTrans
            Try
                If Not UseExistsTrans Then cn.Open()
                cmd.ExecuteNonQuery()
                ' Only inserts replace Serial. An update keeps the Serial it was given, and that
                ' value is returned in the result.
                If Serial = 0 Then Serial = cmd.Parameters("@newcode").Value
                If Not UseExistsTrans Then cn.Close()
                Result_o.Finish(Serial, Result.Success, "")
            Catch sqlexp As SqlException
                LogError(sqlexp, " ::ImRequiredDocs.SaveData")

                ' SQL Server error 2601 is a duplicate key in a unique index, so a row that
                ' clashes with an existing one is reported as SavedBefore rather than as a plain
                ' error.
                If sqlexp.Number = 2601 Then
                    Result_o.Finish(0, Result.SavedBefore, "")
                Else
                    Result_o.Finish(0, Result.Error_, "")

                End If
            Catch exception As Exception
                LogError(exception, " ::ImRequiredDocs.SaveData")
                Result_o.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection this method created is disposed. A connection from the
                ' caller's transaction belongs to the caller.
                If Not UseExistsTrans Then cn.Dispose()
            End Try
        End Using
        Return Result_o
    End Function
#End Region

#Region " DeleteItem Function "
    ''' <summary>
    ''' Deletes the row with the given Serial. Without a transaction, any error returns Error_. With
    ''' a transaction, the error is logged and then thrown as a new Exception, so a batch running
    ''' inside that transaction stops and can roll back. Success means the statement ran, even if no
    ''' row had that Serial.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteImRequiredDoc
        Dim Result_ As EnumDeleteImRequiredDoc
        Dim cn As SqlConnection = Nothing
        Dim UseExistsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(Me.ConStr)
        Else
            cn = DBTrans.Connection
            UseExistsTrans = True
        End If
        Using cmd As New SqlCommand("DELETE FROM ImRequiredDocs WHERE Serial=@Serial", cn)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If UseExistsTrans Then
                    cmd.Transaction = DBTrans
                Else
                    cn.Open()
                End If
                cmd.ExecuteNonQuery()
                If Not UseExistsTrans Then cn.Close()
                Result_ = EnumDeleteImRequiredDoc.Success

            Catch exception As Exception
                LogError(exception, " ::ImRequiredDocs.DeleteItem")
                If UseExistsTrans Then
                    ' The thrown exception carries no message or inner exception. The original
                    ' error goes only to LogError.
                    Throw New Exception
                End If
                Result_ = EnumDeleteImRequiredDoc.Error_
            Finally
                If Not UseExistsTrans Then cn.Dispose()
            End Try
        End Using
        Return Result_
    End Function

    ''' <summary>
    ''' Deletes all the given Serials as a single unit. When the caller passes no transaction, this
    ''' method opens one, deletes every item inside it and commits, or rolls back if any delete
    ''' fails. An empty list commits nothing and returns True. With a caller's transaction, a
    ''' failure is thrown instead of rolled back here.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result_ As Boolean = False
        Dim cn As SqlConnection = Nothing
        Dim UseExistsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(Me.ConStr)
        Else
            cn = DBTrans.Connection
            UseExistsTrans = True
        End If
        Try
            If Not UseExistsTrans Then
                cn.Open()
                ' DBTrans is ByRef, so a variable that the caller passed as Nothing holds this
                ' transaction during the call. It is set back to Nothing once committed or rolled
                ' back.
                DBTrans = cn.BeginTransaction
            End If
            For Each i As Integer In Serials
                ' DeleteItem is always handed a transaction at this point, so its failures reach
                ' the Catch block as exceptions. The Error_ check is a second guard.
                If DeleteItem(i, DBTrans) <> EnumDeleteImRequiredDoc.Success Then Throw New Exception
            Next
            If Not UseExistsTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If
            Result_ = True
        Catch exception As Exception
            LogError(exception, " ::ImRequiredDocs.DeleteSomeItems")
            Result_ = False
            ' Inside a caller's transaction, this method does not roll back. It throws so the
            ' owner of the transaction decides what happens.
            If UseExistsTrans Then
                Throw New Exception
            Else
                ' DBTrans can still be Nothing if opening the connection failed before
                ' BeginTransaction ran, hence the check before rolling back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                cn.Dispose()
            End If
        End Try
        Return Result_
    End Function
    ''' <summary>
    ''' Deletes every row that matches Filters. It first reads only the Serial column through
    ''' GetDataTable with the same filters, then deletes those Serials through the list overload, in
    ''' the same transaction when one is given.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result_ As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Row numbering, count, sort, random and group by are all left at their defaults, so every
        ' matching row is returned.
        Dim Ds As DataSet = Me.GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' An error that GetDataTable catches without a transaction leaves the DataSet with no
        ' tables, and this returns False before any delete. With a transaction, GetDataTable
        ' throws instead.
        If Ds.Tables.Count = 0 Then Return False
        For Each r As DataRow In Ds.Tables(0).Rows 'Second parameter for filters
            ' Serial is the only column selected, so each row holds exactly the key to delete.
            Serials.Add(r(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then Result_ = True
        Return Result_
    End Function

#End Region

#Region " GetDataTable Function "
    ''' <summary>
    ''' Builds one SELECT over the table and returns the filled DataSet. Tables are named d0, d1 and
    ''' so on. Cols lists the columns returned, and Filters becomes the where tail. ResultsCount
    ''' adds TOP n. When RowNumber is given and enabled, the select is wrapped in a CTE named tbl,
    ''' with a RowNumber column, so one page can be taken and a second table carries the total
    ''' count. Without a transaction, errors are logged and an empty DataSet is returned. With one,
    ''' they are thrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SQL As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim WithRow As Boolean = False
        ' Paging is used only when RowNumber is both given and enabled. A disabled RangeInfo
        ' behaves like Nothing.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then WithRow = True
        End If

        With SQL
            ' In paging mode, TOP is not written inside the CTE. It goes on the outer select
            ' further down, so it limits the page and not the numbered set.
            If WithRow Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            ' Each column is followed by a comma. In paging mode the Row_number expression follows
            ' it; otherwise the last comma is removed below.
            For Each c As EnumColumns In Cols
                .Append(GetColumnName(c)).Append(",")
            Next

            If WithRow Then
                .Append("Row_number() over ( order by ")
                Dim t_ As Boolean = True
                If (IsNothing(SortColumns)) Then
                    t_ = False
                Else
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ", and the
                        ' Substring drops that prefix, because "over ( order by " is already
                        ' written. Example: DocName descending gives "[DocName] desc".
                        ' RandomResults then adds ",newid()".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))

                    Else
                        t_ = False
                    End If
                End If
                ' With no sort columns the window is ordered by serial. EnumColumns contains Serial,
                ' so the search finds it, and the fallback to the first requested column is reached
                ' only when a group by leaves serial out.
                If t_ = False Then
                    Dim i_ As Integer
                    Dim arr() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i_ = 0 To arr.Length - 1
                        If arr(i_).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            t_ = True
                            Exit For
                        End If
                    Next
                    If Not t_ Then .Append(GetColumnName(Cols.Item(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Removes the comma left after the last column. Cols must therefore hold at least
                ' one column, or the "select " text itself would be cut.
                .Remove(.Length - 1, 1)
            End If

            ' "Serial<>0" is always there, so every filter from Getfilters can begin with its own
            ' " and " or " or " connector.
            .Append(" From [ImRequiredDocs] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds to PList a parameter for every non-integer value it writes. They are
            ' attached to the command below.
            .Append(Getfilters(Filters, PList))
            ' Every column in Cols that is not an aggregate must also be in GroupBy, because SQL
            ' Server rejects a non-grouped column in the select list.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each c As EnumColumns In GroupBy
                    .Append(GetColumnName(c)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not WithRow Then
                ' Without paging, the ORDER BY is written after the where and group by. It is an
                ' empty string when there are no sort columns and no random order.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' s1 is a snapshot of everything up to ")select ", that is the whole CTE with its
                ' filters. It is reused below to build a second statement over the same rows. Both
                ' statements share the same parameters because they run in one command.
                Dim s1 As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' BETWEEN includes both ends. Example: FromValue 11 and ToValue 20 returns up to
                ' 10 rows, numbered 11 to 20 in the window order.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                .Append(" order by RowNumber")
                ' The second statement adds a second result set, read as table d1. It holds one
                ' row with RowsCount, the number of rows that match the filters before paging.
                ' Example text: "with tbl as (select Serial,RowNumber... )select  count(*) as
                ' RowsCount from tbl".
                .Append(";").Append(s1).Append(" count(*) as RowsCount from tbl")
                s1 = Nothing
            End If
        End With
        Dim Result As New DataSet("D")
        Dim cn As SqlConnection = Nothing
        ' The connection is not opened here. SqlDataAdapter.Fill opens a closed connection and
        ' closes it again, and a connection taken from a transaction is already open.
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
        End If
        Dim cmd As New SqlCommand(SQL.ToString, cn)
        Try
            SQL = Nothing
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' A command on the transaction's connection must be enlisted in that transaction, or
            ' SQL Server rejects it while the transaction is open.
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Dim da As New SqlDataAdapter(cmd)
            Try
                da.Fill(Result)
                For i As Integer = 0 To Result.Tables.Count - 1
                    ' Tables are renamed by position, so callers look for d0, the rows, and in
                    ' paging mode d1, the count, rather than for the default adapter names.
                    Result.Tables(i).TableName = "d" & i
                Next
            Catch exp As Exception
                LogError(exp, " ::ImRequiredDocs.GetDataTable")
                ' The new exception carries the full text of the original. Without a transaction,
                ' the error is swallowed and the caller gets whatever tables were filled before
                ' the failure, possibly none.
                If Not IsNothing(DBTrans) Then Throw New Exception(exp.ToString)
            Finally
                If Not da Is Nothing Then DirectCast(da, IDisposable).Dispose()
            End Try
        Finally
            If Not cmd Is Nothing Then DirectCast(cmd, IDisposable).Dispose()
        End Try
        Return Result
    End Function
#End Region

#Region " UpdateDataTable Function "
    ''' <summary>
    ''' Writes every Added, Modified and Deleted row of Tablex in one transaction; Unchanged and
    ''' Detached rows are skipped. Columns lists the columns written, and each must exist in Tablex.
    ''' PrimaryColumn picks the row to update; a deleted row goes by its Serial. Row states are not reset here, so Added
    ''' rows stay Added after a successful call.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Builds an INSERT and an UPDATE from Columns. The INSERT ends by reading the new identity
        ' into @newcode, and the UPDATE matches rows on PrimaryColumn. Example, with Columns
        ' {DocName, Status} and PrimaryColumn Serial: "Insert Into ImRequiredDocs
        ' ([DocName],[Status]) values (@DocName,@Status); set @newcode=@@identity" and "Update
        ' ImRequiredDocs set DocName=@DocName,Status=@Status where Serial=@Serial".
        Dim InsertSQL As New StringBuilder("Insert Into ImRequiredDocs (")

        Dim UpdateSQL As New StringBuilder("Update ImRequiredDocs set ")
        Dim Values As New StringBuilder 'for values
        ' Parameter names are "@" plus the column name, and the loop below depends on that when it
        ' adds values under the same names.
        For Each col As EnumColumns In Columns
            InsertSQL.Append("[").Append(GetColumnName(col)).Append("]").Append(",")

            If Values.Length <> 0 Then Values.Append(",")
            Values.Append("@").Append(GetColumnName(col))
            UpdateSQL.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next

        InsertSQL.Remove(InsertSQL.Length - 1, 1)
        InsertSQL.Append(") values (").Append(Values.ToString).Append("); set @newcode=@@identity")
        Values = Nothing
        UpdateSQL.Remove(UpdateSQL.Length - 1, 1)

        ' The UPDATE's where parameter has the same form as the set parameters. If PrimaryColumn
        ' is also listed in Columns, both parts refer to the same name.
        UpdateSQL.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim cn As SqlConnection = Nothing
        Dim UseExistsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            UseExistsTrans = True
        End If
        Dim cmd As New SqlCommand("", cn)
        Dim Result As Boolean
        Try
            If Not UseExistsTrans Then
                cn.Open()

                ' With no caller transaction, this method owns one transaction for the whole
                ' table. DBTrans is ByRef, so it is passed on to DeleteItem below and reset to
                ' Nothing after the commit or rollback.
                DBTrans = cn.BeginTransaction
            End If
            cmd.Transaction = DBTrans
            ' Rows are handled in table order, one statement per changed row, all on the one
            ' command. Its parameters are cleared and rebuilt for each row.
            For Each r As DataRow In Tablex.Rows

                Select Case r.RowState
                    Case DataRowState.Added, DataRowState.Modified
                        If r.RowState = DataRowState.Added Then
                            cmd.CommandText = InsertSQL.ToString
                        Else
                            cmd.CommandText = UpdateSQL.ToString
                        End If
                        With cmd.Parameters
                            .Clear()
                            For Each c As EnumColumns In Columns
                                ' Values come from each row's current version. A DBNull in the row
                                ' goes to the database as NULL.
                                .AddWithValue("@" & GetColumnName(c), r(GetColumnName(c)))
                            Next
                            If r.RowState = DataRowState.Added Then
                                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                            Else
                                ' For a Modified row, the key comes from the current value of
                                ' PrimaryColumn. Changing that column in the row would point the
                                ' update at another row.
                                .AddWithValue("@" & GetColumnName(PrimaryColumn), r(GetColumnName(PrimaryColumn)))
                            End If
                        End With
                        cmd.ExecuteNonQuery()
                        ' The new identity is written back into the row's Serial column, so Tablex
                        ' must have a Serial column even when Serial is not listed in Columns.
                        If r.RowState = DataRowState.Added Then r(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                    Case DataRowState.Deleted
                        ' A Deleted row's current values cannot be read, so its Serial comes from
                        ' the Original version. DeleteItem is given the transaction, so a failed
                        ' delete throws and rolls back the whole table.
                        DeleteItem(r(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                End Select
            Next
            If Not UseExistsTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If
            Result = True
        Catch exp As Exception
            LogError(exp, " ::ImRequiredDocs.UpdateDataTable")
            Result = False
            If UseExistsTrans Then
                Throw New Exception
            Else
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                cn.Dispose()
            End If
        Finally
            If Not cmd Is Nothing Then DirectCast(cmd, IDisposable).Dispose()
        End Try
        Return Result
    End Function
#End Region

#Region " GetListDataObj Function "
    ''' <summary>
    ''' Runs GetDataTable and turns each row of its first table into an ImRequiredDocInfo. Only the
    ''' fields named in Cols are set; the rest keep their defaults. Random order is never used here.
    ''' On any error, including a DataSet with no tables, it returns Nothing instead of an empty
    ''' list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ImRequiredDocInfo)
        Dim Result_Objs As New List(Of ImRequiredDocInfo)
        Try
            ' Only table d0 is read. In paging mode the RowsCount table is ignored, and the extra
            ' RowNumber column is never copied.
            For Each r As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ObjTmp As New ImRequiredDocInfo
                ' The fields are set from Cols, not from the row's columns. A column named in Cols
                ' must be present in the result, which holds because GetDataTable selects exactly
                ' Cols.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Serial = r(GetColumnName(col))
                        Case EnumColumns.Contract : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Contract = r(GetColumnName(col))
                        Case EnumColumns.Remarks : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Remarks = r(GetColumnName(col))
                        Case EnumColumns.Scode : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Scode = r(GetColumnName(col))
                        Case EnumColumns.Servernow : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Servernow = r(GetColumnName(col))
                        Case EnumColumns.LC : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.LC = r(GetColumnName(col))
                        Case EnumColumns.Duedate : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Duedate = r(GetColumnName(col))
                        Case EnumColumns.Movedate : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Movedate = r(GetColumnName(col))
                        Case EnumColumns.Status : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Status = r(GetColumnName(col))
                        Case EnumColumns.Opremarks : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.Opremarks = r(GetColumnName(col))
                        Case EnumColumns.DocName : If Not IsDBNull(r(GetColumnName(col))) Then ObjTmp.DocName = r(GetColumnName(col))

                    End Select
                Next
                Result_Objs.Add(ObjTmp)
            Next
        Catch exp As Exception
            LogError(exp, " :: ImRequiredDocs.GetListDataObj")
            ' Nothing, not a partial list, tells callers that the read failed part way.
            Result_Objs = Nothing
        End Try
        Return Result_Objs
    End Function
#End Region

#Region " GetObject Function "
    ''' <summary>
    ''' Packs the given values into a new ImRequiredDocInfo without touching the database or the
    ''' cache. Unlike SaveData, it also takes Servernow.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Contract As Integer, ByVal Remarks As String, ByVal Scode As Integer, ByVal Servernow As Date, ByVal LC As Integer, ByVal Duedate As Integer, ByVal Movedate As Integer, ByVal Status As Integer, ByVal Opremarks As String, ByVal DocName As String) As ImRequiredDocInfo
        Dim ObjTmp As New ImRequiredDocInfo
        With ObjTmp
            .Serial = Serial
            .Contract = Contract
            .Remarks = Remarks
            .Scode = Scode
            .Servernow = Servernow
            .LC = LC
            .Duedate = Duedate
            .Movedate = Movedate
            .Status = Status
            .Opremarks = Opremarks
            .DocName = DocName

        End With
        Return ObjTmp
    End Function
#End Region

#Region " Set and Get item functions for each column "

#Region " Get and Set Depending on Internal Obj "
    ''' <summary>
    ''' Default property, so dao(serial) = value works. Get returns the cached Contract when the
    ''' cache holds this Serial. Otherwise LoadItem loads Serial and fills the cache. If LoadItem
    ''' hits a database error it returns Nothing and this read throws.
    ''' </summary>
    Default Public Property Contract(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Contract
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Contract
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Contract)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                ' Serial goes into the text as an integer literal, and the new value goes in as a
                ' parameter. Example: setting Contract(5) to 3 runs "Update ImRequiredDocs set
                ' [Contract]=@Contract where Serial=5" with @Contract = 3.
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        ' With a caller's transaction the error is thrown before logging so the
                        ' caller can roll back. Without one it is logged and rethrown.
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Contract")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            ' A failed database write throws above, so the cache is not updated then. A cache
            ' that holds another Serial, or none, is left as it is.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Contract = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the Remarks column: a read uses the cache when it holds this
    ''' Serial, and otherwise loads and caches the row. A write runs a one-column UPDATE, then
    ''' patches the cache only if it holds this Serial. Pass UpdateDB False to change only the
    ''' cache.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Remarks)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Remarks")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the Scode column. With a caller transaction, a failed write is
    ''' wrapped and thrown before logging. Without one, it is logged and rethrown. Either way, the
    ''' cache keeps its old value.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Scode)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Scode")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for Servernow. Neither SaveData nor UpdateDataTable's fixed code sets
    ''' this column unless it is listed in Columns, so this setter is the shown way to change it on
    ''' an existing row.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Servernow)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Servernow")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the LC column. The UPDATE is keyed only on Serial, so it changes
    ''' whatever row has that Serial, whether or not the cache was ever loaded.
    ''' </summary>
    Public Property LC(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.LC
            Else : Return CheckLoaded(LoadItem(Serial), Serial).LC
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.LC)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.LC")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.LC = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the integer Duedate column. A read of a row that is missing from
    ''' the table finds the empty object that LoadItem caches.
    ''' </summary>
    Public Property Duedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Duedate
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Duedate
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Duedate)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Duedate")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Duedate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the integer Movedate column. UpdateInternalObj False writes the
    ''' database but leaves a cached copy of this row unchanged, so later reads of this Serial
    ''' return the old cached value.
    ''' </summary>
    Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Movedate
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Movedate)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Movedate")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the Status column. Each call with UpdateDB True is its own
    ''' statement. To change several columns together, pass one DBTrans to every setter and commit
    ''' it yourself.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Status)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Status")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the Opremarks text column. The value is sent as a parameter, so any
    ''' text can be stored without escaping.
    ''' </summary>
    Public Property Opremarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Opremarks
            Else : Return CheckLoaded(LoadItem(Serial), Serial).Opremarks
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Opremarks)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.Opremarks")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Opremarks = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Contract, for the DocName text column. A write that changes zero rows, because no
    ''' row has this Serial, still completes without an error.
    ''' </summary>
    Public Property DocName(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.DocName
            Else : Return CheckLoaded(LoadItem(Serial), Serial).DocName
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.DocName)
                Dim SQL As New StringBuilder("Update ImRequiredDocs set ")
                SQL.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlConnection = Nothing
                Dim UseExistsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    UseExistsTrans = True
                End If
                Using cmd As New SqlCommand(SQL.ToString, cn)
                    SQL = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If UseExistsTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not UseExistsTrans Then cn.Close()
                    Catch exp As Exception
                        If UseExistsTrans Then
                            Throw New Exception(exp.Message, exp)
                        End If
                        LogError(exp, " ::ImRequiredDocs.DocName")
                        Throw
                    Finally
                        If Not UseExistsTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.DocName = value
            End If
        End Set
    End Property
#End Region

#End Region

#End Region

#Region "Functions used by the Class"

#Region " GetColumnName Function "
    ''' <summary>
    ''' Maps each EnumColumns value to its column name in the table. Every SQL builder in this class
    ''' uses this, so renaming a database column means changing only the matching case here.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Contract
                Return "Contract"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.LC
                Return "LC"
            Case EnumColumns.Duedate
                Return "Duedate"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Opremarks
                Return "Opremarks"
            Case EnumColumns.DocName
                Return "DocName"
            Case EnumColumns.NoColumnName
                Return ""
            ' A value outside the enum is written as its numeric text. Example: an EnumColumns
            ' built from 99 gives "99".
            Case Else
                Return Col.ToString
        End Select
    End Function
#End Region
#Region " Get Sort Query Function "
    ''' <summary>
    ''' Builds the ORDER BY suffix. Example: DocName descending then Serial gives " order by
    ''' [DocName] desc,[Serial]". RandomResults adds ",newid()" after the columns, or gives " order
    ''' by newid() " when there are none. With no sort columns and no random order, it returns an
    ''' empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortSQL As New StringBuilder
        With SortSQL
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each c As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(c.Column)).Append("]").Append(IIf(c.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last sort column. This runs only when at least one
                ' column was written.
                .Remove(.Length - 1, 1)
            End If
            ' NEWID() gives a new value per row, so sorting on it shuffles the rows. After real
            ' sort columns, it only breaks ties among equal values.
            If RandomResults Then
                If SortSQL.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SortSQL.ToString
    End Function
#End Region
#Region " Get Filters Function "
    ''' <summary>
    ''' Builds the tail of the where clause from Filters, in list order. For each criteria it writes
    ''' its connector, an optional opening bracket, the Contains operation and bracket when used,
    ''' the column, the operator, the value, and any closing brackets. Int and list values are
    ''' written into the SQL text; all other types go in as parameters added to PList. Nothing or an
    ''' empty list returns an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SqlFilters As New StringBuilder
        Dim ShowCondition As Boolean
        If Not IsNothing(Filters) Then
            With SqlFilters
                ShowCondition = True
                For Each c As Criteria In Filters
                    ShowCondition = True
                    ' KeyValue must be a RangeInfo for RangeValues criteria. A disabled range
                    ' skips the whole criterion, including its connector and any bracket it
                    ' carries, so a skipped bracket leaves the remaining brackets unbalanced.
                    If c.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(c.KeyValue) Then
                        ShowCondition = DirectCast(c.KeyValue, RangeInfo).Enable
                    End If
                    If ShowCondition Then
                        ' Empty_ writes no connector. It is meant for the criterion right after an
                        ' opening bracket written by an earlier criterion.
                        Select Case c.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case c.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select

                        ' For Contains, the operation text and its opening bracket come before the
                        ' column, which gives the form Contains(Column, @param).
                        Select Case c.Operation
                            Case EnumOperation.Contains : .Append(GetOperation(c.Operation)).Append("(")
                        End Select

                        ' NoColumnName writes no column, so the criterion is only its operation
                        ' and value, for example a free SQL fragment.
                        Select Case c.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(c.ColName))
                        End Select

                        Select Case c.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(c.Operation))
                        End Select
                        ' The chosen data type decides how the value is written: a text parameter,
                        ' list text, an integer literal, a From/To parameter pair, nothing, or a
                        ' generic parameter.
                        Select Case c.DataType
                            Case EnumDataType.Txt
                                Select Case c.Operation
                                    Case EnumOperation.Contains
                                        ' Parameters are named after the column and numbered by
                                        ' their place in PList, so two Txt criteria on the same
                                        ' column get distinct names.
                                        PList.Add(New SqlParameter("@" & GetColumnName(c.ColName) & PList.Count, GetSearchQuery(c.KeyValue.ToString, c.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(c.ColName) & PList.Count, c.KeyValue.ToString))
                                End Select
                                ' PList.Count minus 1 is the index just used for the name added
                                ' above. Example: with two parameters already in PList, a Remarks
                                ' value becomes @Remarks2.
                                .Append("@").Append(GetColumnName(c.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' The list is written into the SQL text, not sent as parameters,
                                ' so its form depends only on GetSerialsStrFromList.
                                .Append(GetSerialsStrFromList(c.KeyValue))
                            Case EnumDataType.Int
                                ' CInt writes the number directly into the SQL text as a literal.
                                ' A KeyValue that cannot convert to Integer throws here.
                                .Append(CInt(c.KeyValue))
                            Case EnumDataType.RangeValues
                                If ShowCondition Then 'Append only if not Auto Value []
                                    With DirectCast(c.KeyValue, RangeInfo)
                                        ' Writes "@From And @To", one parameter per bound, so the
                                        ' criteria's operation must fit a value in that form.
                                        PList.Add(New SqlParameter("@" & GetColumnName(c.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(c.ColName) & PList.Count, .ToValue))
                                        ' Example: a Duedate range with two parameters already in
                                        ' PList writes "@Duedate2 And @Duedate3" and adds both
                                        ' parameters.
                                        SqlFilters.Append("@").Append(GetColumnName(c.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(c.ColName)).Append(PList.Count - 1)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type sends KeyValue as a parameter of its own
                                ' type, named the same way as the text parameters.
                                PList.Add(New SqlParameter("@" & GetColumnName(c.ColName) & PList.Count, c.KeyValue))
                                .Append("@").Append(GetColumnName(c.ColName)).Append(PList.Count - 1)
                        End Select

                        Select Case c.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select

                        Select Case c.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return SqlFilters.ToString
    End Function
#End Region
#Region " GetSearchQuery Function "
    ''' <summary>
    ''' Turns free text into a full-text search condition for the Contains operation. Words are
    ''' joined by " And " or " Or " as ContainsType asks; any other value writes no connector.
    ''' Inside a quoted phrase, words are joined by " near ". Example: the text "big red" car gives
    ''' "big near red" And car, with the quote marks kept.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SQL As New StringBuilder
        ' Splitting on spaces drops the empty tokens that consecutive spaces would give.
        Dim s1 As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0

        Dim NearCondition As Boolean = False
        With SQL
            While i < s1.Length
                If i <> 0 Then
                    If NearCondition Then
                        ' No connector is written next to a token that is only a quote mark.
                        ' Example: the tokens ", big and " come out as "big" with no spaces.
                        If Not s1(i - 1) = """" And Not s1(i) = """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A token with an odd number of quote marks toggles phrase mode, whether it opens
                ' or closes the phrase.
                If (s1(i).Length - s1(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If NearCondition Then
                        NearCondition = False
                    Else
                        NearCondition = True
                    End If
                End If
                SQL.Append(s1(i))

                i = i + 1 'Next item
            End While
        End With

        Return SQL.ToString
    End Function
#End Region
#Region " StripNoiseWords Function "
    ''' <summary>
    ''' Removes common English words, single letters and single digits from s. Each match is
    ''' replaced by a space, then runs of whitespace are collapsed and the ends trimmed. Example:
    ''' "the red car 3" becomes "red car". Matching ignores case and uses word boundaries, so "them"
    ''' is removed as a word but "theme" is kept.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim str As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' The optional \s? on both sides also takes the spaces around a match, so the replacement
        ' space can leave double spaces. The next line collapses those.
        Dim s1 As String = System.Text.RegularExpressions.Regex.Replace(s, str, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        s1 = System.Text.RegularExpressions.Regex.Replace(s1, "\s+", " ")
        Return s1.Trim
    End Function
#End Region
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Set after the first Dispose call, so later calls skip the clean-up.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ''' <summary>
    ''' The only thing to release is the cached row. Connections are never held between calls, so
    ''' the disposing flag makes no difference here.
    ''' </summary>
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
End Class
