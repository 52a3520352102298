' Reads and writes rows of the ClientsSubscriptions SQL Server table through ADO.NET, either one
' row at a time or in bulk. Callers describe queries with Criteria, SortColumn and EnumColumns
' values. GetDataTable turns these into SQL text through Getfilters and GetSortQuery, binding most
' values as parameters while integers and integer lists go straight into the text. GetListDataObj
' and the filter overload of DeleteSomeItems are built on GetDataTable. LoadItem fills a
' ClientsSubscriptionInfo and may keep it in DataObj, which each per-column property reads first
' and patches after writing. Each write method accepts an optional SqlTransaction; with one it
' runs on that transaction's connection and leaves commit, rollback and closing to the caller, and
' without one it opens and closes its own connection.
Imports SoftexEngine
Imports SoftexEngine.SoftexDAO
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Imports SoftexEngine.Data_Handling_Modules


''' <summary>
''' Inherits the connection string, error logging, shared enums and helpers such as CheckLoaded,
''' GetOperation and GetSerialsStrFromList from SoftexDAO. The only state an instance adds is the
''' DataObj cache and the disposed flag, so two callers using one instance share the same cached
''' record.
''' </summary>
Public Class ClientsSubscriptions_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Each member except NoColumnName maps through GetColumnName to the SQL column of the same
    ''' name, and that name is also the key used to read DataRow values. NoColumnName maps to an
    ''' empty string, which Getfilters uses to write a condition that has no column in front of its
    ''' operator.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Fromdate
        Todate
        Itemcode
        Movetext
        Price
        Coin
        Coinrate
        Client
        Remarks
        Servernow
        Scode
        Status
        NoColumnName
    End Enum
    ''' <summary>
    ''' The result type of DeleteItem. Error_ can only come back when DeleteItem runs on its own
    ''' connection; inside a caller's transaction a failure is thrown instead, so callers in that
    ''' mode see only Success.
    ''' </summary>
    Enum EnumDeleteClientsSubscription
        Error_
        Success
    End Enum

    ' Used to represent one search condition
    Public Class Criteria
        Public ColName As EnumColumns = Nothing ' Column Name
        Public DataType As EnumDataType = Nothing ' Datatype of Value
        ''' <summary>
        ''' How KeyValue is read depends on DataType: Txt becomes a parameter, ListOfInteger goes
        ''' through GetSerialsStrFromList, Int is written as an integer literal, RangeValues must be
        ''' a RangeInfo, and other types become a parameter.
        ''' </summary>
        Public KeyValue = New [Object] ' Value
        Public Operation As EnumOperation = Nothing  '  Type of Operation (=, >, <, ..etc)
        ''' <summary>
        ''' Getfilters writes this connector in front of the condition, including the first one in
        ''' the list, because every filter follows the fixed clause 'Serial&lt;&gt;0'. So And_ on
        ''' the first criterion gives 'where Serial&lt;&gt;0 and ...', OR_ gives 'where
        ''' Serial&lt;&gt;0 or ...', and Empty_ writes nothing at all.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or = Nothing  ' Type of Condition ( And, Or )
        ''' <summary>
        ''' Only OpenBracket and CloseBracket write anything, one parenthesis each. Balancing them
        ''' across the list is up to the caller, for example OpenBracket on the first criterion of a
        ''' group and CloseBracket on its last.
        ''' </summary>
        Public Position As EnumConditionPosition = Nothing ' position of condition ( No Brackets, Open Bracket, Close Bracket )
        ''' <summary>
        ''' Read only for Txt criteria whose Operation is Contains, where GetSearchQuery uses it to
        ''' join the words outside double quotes.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or ' if operation = contains then this condition field specify the type of condition between words ( And, Or )

        ''' <summary>
        ''' Leaves every field at Nothing, which for these enum fields is the member with value
        ''' zero. A caller who fills the fields one by one must therefore set DataType and Operation
        ''' explicitly.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The optional arguments default to an And_ connector, no brackets, and And_ between the
        ''' words of a Contains search. So a criterion built with only the first four arguments
        ''' narrows the result further than 'Serial&lt;&gt;0'.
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

    ' Used to Sort by Column with Direction
    Public Class SortColumn
        ''' <summary>
        ''' GetSortQuery puts the column name in square brackets and appends ' desc' when IsDesc is
        ''' True. The order of a SortColumn list is the order of the ORDER BY keys, with the first
        ''' entry as the primary key.
        ''' </summary>
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        ' create object from SortColumn to specify sort column and direction
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Plain record with one field per table column. A field that was not read keeps its default:
    ''' zero for numbers, an empty string for Movetext and Remarks, and DateTime.MinValue for
    ''' Servernow. A zero therefore cannot be told apart from a NULL column or from a column that
    ''' was not selected.
    ''' </summary>
    Public Class ClientsSubscriptionInfo
        Public Serial As Integer
        Public Fromdate As Integer
        Public Todate As Integer
        Public Itemcode As Integer
        Public Movetext As String = ""
        Public Price As Decimal
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Client As Integer
        Public Remarks As String = ""
        ''' <summary>
        ''' SaveData neither inserts nor updates this column. Only the Servernow property setter, or
        ''' UpdateDataTable with Servernow listed in Columns, writes it.
        ''' </summary>
        Public Servernow As DateTime
        Public Scode As Integer
        Public Status As Integer
    End Class
    ''' <summary>
    ''' Cached record shared by every field property. Each getter returns the cached value when it
    ''' holds the Serial given, and loads that Serial otherwise.
    ''' </summary>
    Private DataObj As ClientsSubscriptionInfo = Nothing

    ''' <summary>
    ''' Passes the connection string and database name to SoftexDAO. Nothing connects here; each
    ''' method that runs without a transaction opens its own connection from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub


    ''' <summary>
    ''' Reads the single row with this Serial and copies each non-NULL column into a new record. If
    ''' no row matches, the record is still returned, with Serial 0 and every field at its default.
    ''' On any exception the error is logged and Nothing is returned. With UpdateInternalObj True,
    ''' the result replaces DataObj even when it is Nothing or that empty record, so a failed or
    ''' empty load also clears the previous cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ClientsSubscriptionInfo
        Dim Tmp As New ClientsSubscriptionInfo
        Using _Con As New SqlConnection(ConStr)
            ' SELECT * returns every column, but only the columns with an If block below are
            ' copied. A column added to the table is ignored until a block is written for it.
            ' Columns are looked up by name, so their order in the table does not matter.
            Using cmd As New SqlCommand("select * from [ClientsSubscriptions] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", _Con)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    _Con.Open()
                    Dim dr As SqlDataReader = cmd.ExecuteReader()
                    ' Tmp.Serial is set only inside this block. So LoadItem(42) on a table without
                    ' row 42 returns a record with Serial 0, and the property getters, which
                    ' compare DataObj.Serial with 42, will not treat that record as cached.
                    If (dr.Read) Then
                        Tmp.Serial = Serial
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Fromdate))) Then
                            Tmp.Fromdate = CType(dr(GetColumnName(EnumColumns.Fromdate)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Todate))) Then
                            Tmp.Todate = CType(dr(GetColumnName(EnumColumns.Todate)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Itemcode))) Then
                            Tmp.Itemcode = CType(dr(GetColumnName(EnumColumns.Itemcode)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Movetext))) Then
                            Tmp.Movetext = CType(dr(GetColumnName(EnumColumns.Movetext)), String)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Price))) Then
                            Tmp.Price = CType(dr(GetColumnName(EnumColumns.Price)), Decimal)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Coin))) Then
                            Tmp.Coin = CType(dr(GetColumnName(EnumColumns.Coin)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Coinrate))) Then
                            Tmp.Coinrate = CType(dr(GetColumnName(EnumColumns.Coinrate)), Decimal)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Client))) Then
                            Tmp.Client = CType(dr(GetColumnName(EnumColumns.Client)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Remarks))) Then
                            Tmp.Remarks = CType(dr(GetColumnName(EnumColumns.Remarks)), String)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Servernow))) Then
                            Tmp.Servernow = CType(dr(GetColumnName(EnumColumns.Servernow)), DateTime)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Scode))) Then
                            Tmp.Scode = CType(dr(GetColumnName(EnumColumns.Scode)), Integer)
                        End If
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Status))) Then
                            Tmp.Status = CType(dr(GetColumnName(EnumColumns.Status)), Integer)
                        End If

                    End If
                    ' The reader is closed before the connection because the connection cannot run
                    ' anything else while a reader is open on it. When an exception skips this
                    ' line, the Using blocks still dispose the command and the connection.
                    dr.Close() : dr = Nothing
                    _Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: " & "ClientsSubscriptions.LoadItem")
                    ' Returning Nothing instead of throwing means callers must test the result.
                    ' The property getters hand it on to CheckLoaded together with the Serial they
                    ' asked for.
                    Tmp = Nothing
                End Try
            End Using
        End Using

        If UpdateInternalObj Then
            DataObj = Tmp
        End If
        Return Tmp
    End Function

    ' insert/update data
    Public Function SaveData(ByVal Serial As Integer, ByVal Fromdate As Integer, ByVal Todate As Integer, ByVal Itemcode As Integer, ByVal Movetext As String, ByVal Price As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Client As Integer, ByVal Remarks As String, ByVal Scode As Integer, ByVal Status As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim _SaveResult As New SaveResult
        Dim _Con As SqlConnection = Nothing
        Dim _ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Con = New SqlConnection(ConStr)
        Else
            ' A transaction can only be begun on an open connection, so the borrowed connection is
            ' already open. This method then neither opens, closes nor disposes it.
            _Con = DBTrans.Connection
            _ExternalTrans = True
        End If
        Dim Sqlbuilder As New StringBuilder
        If Serial = 0 Then
            ' After the insert, @newcode is set from @@IDENTITY, the last identity value created
            ' in the session. That value is read back through the output parameter declared below.
            Sqlbuilder.Append("Insert Into ClientsSubscriptions ([").Append(GetColumnName(EnumColumns.Fromdate)).Append("],[").Append(GetColumnName(EnumColumns.Todate)).Append("],[").Append(GetColumnName(EnumColumns.Itemcode)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Price)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Client)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("]) Values (@Fromdate,@Todate,@Itemcode,@Movetext,@Price,@Coin,@Coinrate,@Client,@Remarks,@Scode,@Status) set @newcode=@@identity")
        Else
            ' The update rewrites every column except Serial and Servernow. Callers must therefore
            ' pass the current values of fields they do not mean to change; passing an empty
            ' Remarks, for example, clears it. The WHERE clause names the Serial column directly,
            ' so renaming that column needs a change here as well as in GetColumnName.
            Sqlbuilder.Append("UPDATE ClientsSubscriptions SET [").Append(GetColumnName(EnumColumns.Fromdate)).Append("]= @Fromdate,[").Append(GetColumnName(EnumColumns.Todate)).Append("]= @Todate,[").Append(GetColumnName(EnumColumns.Itemcode)).Append("]= @Itemcode,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Price)).Append("]= @Price,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Client)).Append("]= @Client,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status where Serial=@Serial")

        End If
        Using cmd As New SqlCommand(Sqlbuilder.ToString, _Con)
            Sqlbuilder = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                ' Every parameter, including @Serial and @newcode, is added for both statements.
                ' The insert text never refers to @Serial and the update never assigns @newcode;
                ' SQL Server accepts parameters that the text does not use.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromdate), Fromdate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Todate), Todate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Price), Price)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If _ExternalTrans Then cmd.Transaction = DBTrans
            Try
                If _ExternalTrans = False Then _Con.Open()
                cmd.ExecuteNonQuery()
                ' Only an insert reads the output parameter. Its identity value becomes the Serial
                ' reported through SaveResult, while an update reports the Serial it was given.
                If Serial = 0 Then
                    Serial = cmd.Parameters("@newcode").Value
                End If
                If _ExternalTrans = False Then _Con.Close()
                _SaveResult.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::ClientsSubscriptions.SaveData")
                ' Error 2601 comes from a unique index. A violation of a unique or primary key
                ' constraint raises error 2627 instead, and that number lands in the Error_
                ' branch.
                If ex.Number = 2601 Then
                    _SaveResult.Finish(0, Result.SavedBefore, "")
                Else
                    _SaveResult.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ClientsSubscriptions.SaveData")
                _SaveResult.Finish(0, Result.Error_, "") ' Error
            Finally
                ' Only a connection this method created is disposed. The caller's transaction
                ' connection stays open for the commands that follow.
                If _ExternalTrans = False Then _Con.Dispose()
            End Try
        End Using
        Return _SaveResult
    End Function
    ''' <summary>
    ''' Deletes the row with this Serial. Deleting a Serial that does not exist still returns
    ''' Success, because the affected-row count is not checked. Inside a caller's transaction a
    ''' failure is logged and then thrown as a new Exception that does not wrap the original.
    ''' DeleteSomeItems and UpdateDataTable rely on that throw to reach their rollback.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteClientsSubscription
        Dim _Result As EnumDeleteClientsSubscription
        Dim _Con As SqlConnection = Nothing
        Dim _ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Con = New SqlConnection(ConStr)
        Else
            _Con = DBTrans.Connection
            _ExternalTrans = True
        End If
        ' The statement names the Serial column directly rather than through GetColumnName, so
        ' renaming that column needs a change here too.
        Using cmd As New SqlCommand("DELETE FROM ClientsSubscriptions WHERE Serial=@Serial", _Con)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If _ExternalTrans Then
                    ' When a transaction is shared, the command only joins it and relies on its
                    ' connection already being open; opening it here would fail.
                    cmd.Transaction = DBTrans
                Else
                    _Con.Open()
                End If
                cmd.ExecuteNonQuery()
                If _ExternalTrans = False Then _Con.Close()
                _Result = EnumDeleteClientsSubscription.Success
            Catch ex As Exception
                LogError(ex, " ::ClientsSubscriptions.DeleteItem")
                If _ExternalTrans Then
                    Throw New Exception
                Else
                    _Result = EnumDeleteClientsSubscription.Error_
                End If
            Finally
                If _ExternalTrans = False Then _Con.Dispose()
            End Try
        End Using
        Return _Result
    End Function

    ''' <summary>
    ''' Deletes all the given Serials as one unit. Without a caller's transaction it opens a
    ''' connection and starts its own transaction, so either every delete commits or the first
    ''' failure rolls all of them back and False is returned. Inside a caller's transaction it
    ''' throws on failure and leaves the rollback to the caller. A Serial listed twice is simply
    ''' deleted again, which succeeds because DeleteItem does not count rows.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim _Result As Boolean = False
        Dim _Con As SqlConnection = Nothing
        Dim _ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Con = New SqlConnection(ConStr)
        Else
            _Con = DBTrans.Connection
            _ExternalTrans = True
        End If
        Try
            If Not _ExternalTrans Then
                _Con.Open()
                ' DBTrans is ByRef, so a caller that passed Nothing holds this transaction during
                ' the call; it is set back to Nothing once committed or rolled back. An empty list
                ' commits an empty transaction and returns True.
                DBTrans = _Con.BeginTransaction
            End If
            ' Each DeleteItem call receives the transaction, so it runs on the shared connection
            ' and throws on error rather than returning Error_. The comparison is a second guard
            ' that turns any non-Success result into an exception as well.
            For Each _Serial As Integer In Serials
                If DeleteItem(_Serial, DBTrans) <> EnumDeleteClientsSubscription.Success Then
                    Throw New Exception
                End If
            Next
            If _ExternalTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                _Con.Close()
            End If
            _Result = True
        Catch ex As Exception
            LogError(ex, " ::ClientsSubscriptions.DeleteSomeItems")
            _Result = False
            If _ExternalTrans Then
                Throw New Exception
            Else
                ' DBTrans is Nothing here when Open or BeginTransaction failed, or when the commit
                ' already went through and only the Close failed. In both cases there is nothing
                ' to roll back.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                ' The connection is disposed only on this failure path; on success it was closed
                ' after the commit.
                _Con.Dispose()
            End If
        End Try
        Return _Result
    End Function
    ''' <summary>
    ''' Selects the Serials that match Filters through GetDataTable and passes them to the list
    ''' overload. When DBTrans is given, the select and the deletes both run in that transaction.
    ''' With an empty or Nothing filter list, GetDataTable still applies 'Serial&lt;&gt;0', so every
    ''' row with a nonzero Serial is deleted.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim _Result As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim _List As New List(Of Integer)
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' Without a transaction, GetDataTable returns an empty DataSet when its query fails, and
        ' this check turns that into False. A query that matches no rows gives a table with zero
        ' rows instead, which leads to an empty list, an empty committed transaction and True.
        If Ds.Tables.Count = 0 Then Return False
        For Each _dr As DataRow In Ds.Tables(0).Rows
            _List.Add(_dr(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(_List, DBTrans) Then
            _Result = True
        End If
        Return _Result
    End Function


    ''' <summary>
    ''' Builds one SELECT over ClientsSubscriptions from the chosen columns, filters, grouping and
    ''' sort, runs it through a SqlDataAdapter, and returns the tables renamed d0, d1 and so on. In
    ''' plain mode, ResultsCount adds TOP n. When RowNumber is enabled, the query becomes a common
    ''' table expression that numbers the rows and returns those whose number lies between FromValue
    ''' and ToValue. It also adds a second result set, d1, holding the total row count. Without a
    ''' transaction, failures are logged and an empty DataSet is returned; with one, they are
    ''' rethrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SqlQuery As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim isRowNumberQuery As Boolean = False
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            isRowNumberQuery = True
        End If
        With SqlQuery
            If isRowNumberQuery Then
                ' Paged form, for example with Cols Serial and Client, a sort on Client and rows
                ' 11 to 20: "with tbl as (select Serial,Client,Row_number() over ( order by
                ' [Client]) as 'RowNumber' From [ClientsSubscriptions] where Serial<>0 )select *
                ' from tbl where RowNumber between 11 and 20 order by RowNumber;" followed by the
                ' same CTE with "select count(*) as RowsCount from tbl".
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' A ResultsCount of zero or less means no limit.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Each column is followed by a comma. In paged mode that comma separates the last
            ' column from Row_number(), and in plain mode it is trimmed further down. Cols needs
            ' at least one entry: with none, the plain query becomes 'select From ...', which SQL
            ' Server rejects, and the paged fallback below reads Cols(0).
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If isRowNumberQuery Then
                .Append("Row_number() over ( order by ")
                Dim _Found As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with ' order by ' whenever
                        ' SortColumns is non-empty, so cutting that prefix leaves just the key
                        ' list for the OVER clause. With RandomResults the list ends in
                        ' ',newid()', which numbers rows with equal keys in a random order.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        _Found = False
                    End If
                Else
                    _Found = False
                End If
                ' With no sort columns, numbering falls back to serial when there is no grouping
                ' or when Serial is among the grouped columns, because a grouped query can only
                ' order by grouped columns. The loop over the enum names always finds Serial, so
                ' the fallback to the first selected column is reached only when grouping leaves
                ' Serial out. RandomResults has no effect in this case.
                If Not _Found Then
                    Dim Names() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Names.Length - 1
                        If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            _Found = True
                            Exit For
                        End If
                    Next
                    If Not _Found Then
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' In plain mode the trailing comma after the last column is removed. The paged
                ' branch needs no trim because Row_number() follows the comma.
                .Remove((.Length() - 1), 1)
            End If
            ' 'Serial<>0' is always the first condition, so each filter from Getfilters can start
            ' with its own connector, and rows with Serial 0 are never returned. An OR_ connector
            ' on the first filter joins it to this clause, so 'where Serial<>0 or ...' matches
            ' every row with a nonzero Serial unless brackets group the conditions differently.
            .Append(" From [ClientsSubscriptions] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
            ' Grouping is written after the filters and before ORDER BY. SQL Server then accepts
            ' only grouped columns or aggregates in the select list and the sort.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each _Col As EnumColumns In GroupBy
                    .Append(GetColumnName(_Col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not isRowNumberQuery Then
                ' In plain mode the sort comes last. With no sort columns and RandomResults False,
                ' nothing is appended and the row order is left to SQL Server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Str captures everything up to and including ')select ', before TOP and the page
                ' range are added. It is reused below to repeat the CTE for the count query.
                Dim Str As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' RowNumber.Enable is always True in this branch, because paged mode is chosen
                ' only when it is set. BETWEEN includes both bounds, and the bounds are written as
                ' literal numbers.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                End If
                .Append(" order by RowNumber")
                ' The second statement counts every row the CTE yields, ignoring the page bounds
                ' and ResultsCount. So d1 holds the total across all pages.
                .Append(";").Append(Str).Append(" count(*) as RowsCount from tbl")
                Str = Nothing
            End If
        End With
        Dim _dataSet As New DataSet("D")
        Dim _Con As SqlConnection = Nothing
        ' With a transaction the command uses that transaction's open connection. Otherwise the
        ' connection is left closed, and Fill opens it and closes it again, as SqlDataAdapter does
        ' for a closed connection.
        If IsNothing(DBTrans) Then
            _Con = New SqlConnection(ConStr)
        Else
            _Con = DBTrans.Connection
        End If
        Using cmd As New SqlCommand(SqlQuery.ToString, _Con)
            SqlQuery = Nothing
            'Fill Parameter List
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    cmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                cmd.Transaction = DBTrans
            End If
            Using da As New SqlDataAdapter(cmd)
                Try
                    da.Fill(_dataSet)
                    ' Tables are renamed in order, so callers read rows from d0 and, in paged
                    ' mode, the total from d1.
                    For i As Integer = 0 To _dataSet.Tables.Count - 1
                        _dataSet.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ClientsSubscriptions.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        ' Inside a transaction the error is rethrown with the full text of the
                        ' original, so the caller can roll back. Without one, the DataSet comes
                        ' back with whatever Fill produced, possibly no tables, so Tables(0) may
                        ' not exist.
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return _dataSet
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable back to the table in one transaction. Added rows
    ''' are inserted, Modified rows are updated by PrimaryColumn, Deleted rows go through
    ''' DeleteItem, and Unchanged or Detached rows are skipped. Only the listed Columns are written,
    ''' and each must exist in the DataTable under its GetColumnName name. AcceptChanges is not
    ''' called, so the row states stay as they were after the method returns.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim _Result As Boolean
        Dim InsertQuery As New StringBuilder("Insert Into ClientsSubscriptions (")
        Dim UpdateQuery As New StringBuilder("Update ClientsSubscriptions set ")
        Dim ValuesStr As New StringBuilder()
        For Each _Column As EnumColumns In Columns
            ' The same column list feeds both statements. For example, Columns Client and Price
            ' with PrimaryColumn Serial give "Insert Into ClientsSubscriptions ([Client],[Price])
            ' values (@Client,@Price); set @newcode=@@identity" and "Update ClientsSubscriptions
            ' set Client=@Client,Price=@Price where Serial=@Serial".
            InsertQuery.Append("[").Append(GetColumnName(_Column)).Append("]").Append(",")
            If ValuesStr.Length <> 0 Then
                ValuesStr.Append(",")
            End If
            ValuesStr.Append("@").Append(GetColumnName(_Column))
            UpdateQuery.Append(GetColumnName(_Column)).Append("=@").Append(GetColumnName(_Column)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        InsertQuery.Append(") values (").Append(ValuesStr.ToString).Append("); set @newcode=@@identity")
        ValuesStr = Nothing
        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim _Con As SqlConnection = Nothing
        Dim _ExternalTrans As Boolean = False
        If IsNothing(DBTrans) Then
            _Con = New SqlConnection(ConStr)
        Else
            _Con = DBTrans.Connection
            _ExternalTrans = True
        End If
        Using cmd As New SqlCommand("", _Con)
            Try
                If Not _ExternalTrans Then
                    _Con.Open()
                    ' DBTrans is ByRef. A caller that passed Nothing holds the transaction started
                    ' here during the call; it is set back to Nothing once committed or rolled back.
                    DBTrans = _Con.BeginTransaction
                End If
                ' The command is tied to the transaction once; only its text and parameters change
                ' from row to row.
                cmd.Transaction = DBTrans
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                cmd.CommandText = InsertQuery.ToString
                            Else
                                cmd.CommandText = UpdateQuery.ToString
                            End If
                            With cmd.Parameters
                                ' Parameters are cleared for each row because the two statements
                                ' need different extra parameters: @newcode for an insert, and the
                                ' primary key for an update.
                                .Clear()
                                For Each _Column As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(_Column), dr(GetColumnName(_Column)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            If dr.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column
                                ' whatever PrimaryColumn is, so the DataTable needs a Serial
                                ' column even when Columns does not list it. The row keeps its
                                ' Added state after this assignment.
                                dr(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row only exposes its original values, so its Serial has to be
                            ' read from the Original version. With the transaction set, DeleteItem
                            ' throws on failure, which leads to the rollback below.
                            DeleteItem(dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not _ExternalTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    _Con.Close()
                End If
                _Result = True
            Catch ex As Exception
                LogError(ex, " ::ClientsSubscriptions.UpdateDataTable")
                _Result = False
                ' Inside a caller's transaction the failure is rethrown as a new Exception without
                ' the original. The caller's rollback then also undoes the rows this call had
                ' already written.
                If _ExternalTrans Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    _Con.Dispose()
                End If
            End Try
        End Using
        Return _Result
    End Function


    ' Generate List of DataObject 
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ClientsSubscriptionInfo)
        Dim Items As New List(Of ClientsSubscriptionInfo)
        Try
            For Each _dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim _Item As New ClientsSubscriptionInfo
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            ' A NULL value is skipped and the field keeps its default. Each CType
                            ' expects the database value to convert to the field's type, so an int
                            ' column for Fromdate or a decimal for Price; a failed conversion ends
                            ' the whole call with Nothing.
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Serial = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Fromdate
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Fromdate = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Todate
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Todate = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Itemcode = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Movetext = CType(_dr(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.Price
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Price = CType(_dr(GetColumnName(col)), Decimal)
                            End If
                        Case EnumColumns.Coin
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Coin = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Coinrate = CType(_dr(GetColumnName(col)), Decimal)
                            End If
                        Case EnumColumns.Client
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Client = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Remarks = CType(_dr(GetColumnName(col)), String)
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Servernow = CType(_dr(GetColumnName(col)), DateTime)
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Scode = CType(_dr(GetColumnName(col)), Integer)
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(_dr(GetColumnName(col))) Then
                                _Item.Status = CType(_dr(GetColumnName(col)), Integer)
                            End If
                    End Select
                Next
                Items.Add(_Item)
            Next
        Catch ex As Exception
            LogError(ex, " :: ClientsSubscriptions.GetListDataObj")
            Items = Nothing
        End Try
        Return Items
    End Function

    ''' <summary>
    ''' Builds a record in memory from the given values without touching the database or DataObj.
    ''' Serial is stored as given, so the record can describe a row that has not been saved yet.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Fromdate As Integer, ByVal Todate As Integer, ByVal Itemcode As Integer, ByVal Movetext As String, ByVal Price As Decimal, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Client As Integer, ByVal Remarks As String, ByVal Servernow As DateTime, ByVal Scode As Integer, ByVal Status As Integer) As ClientsSubscriptionInfo
        Dim Tmp As New ClientsSubscriptionInfo
        With Tmp
            .Serial = Serial
            .Fromdate = Fromdate
            .Todate = Todate
            .Itemcode = Itemcode
            .Movetext = Movetext
            .Price = Price
            .Coin = Coin
            .Coinrate = Coinrate
            .Client = Client
            .Remarks = Remarks
            .Servernow = Servernow
            .Scode = Scode
            .Status = Status
        End With
        Return Tmp
    End Function


    ''' <summary>
    ''' This is the default property, so dao(serial) = value sets Fromdate. The getter uses the
    ''' cached record when it holds Serial and otherwise loads and caches the record for Serial.
    ''' UpdateDB writes this single column. UpdateInternalObj updates the cache only when it holds
    ''' Serial; otherwise the cache is left alone and the next getter loads the row.
    ''' </summary>
    Default Public Property Fromdate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Fromdate
            End If
            ' When the cache does not hold Serial, LoadItem runs with its default
            ' UpdateInternalObj True, so this load replaces DataObj. Its result, which may be
            ' Nothing or an empty record, is passed with the Serial asked for to CheckLoaded, and
            ' the field is read from what CheckLoaded returns.
            Return CheckLoaded(LoadItem(Serial), Serial).Fromdate
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False the database is skipped and only the cached record can change. A
            ' later getter then returns a value the table does not have, until something writes it
            ' or the cache is reloaded.
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Fromdate)
                ' The new value goes in as a parameter, while Serial is written into the WHERE
                ' clause as an integer literal. For Serial 42 the text is "Update
                ' ClientsSubscriptions set [Fromdate]=@Fromdate where Serial=42".
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        ' The number of affected rows is not checked. Setting a value for a Serial
                        ' with no row therefore completes without error, and the cache is touched
                        ' only if it already holds that Serial.
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        ' With a shared transaction, the failure is thrown to the caller instead
                        ' of being logged. Without one, it is logged and then thrown, so the cache
                        ' below is not updated.
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Fromdate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Fromdate = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Stored as an Integer, like Fromdate; ToStringDetails turns both into dates with getdate. The
    ''' setter does not compare the value with Fromdate, so keeping Todate after Fromdate is up to
    ''' callers.
    ''' </summary>
    Public Property Todate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Todate
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Todate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Todate)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Todate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Todate = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Integer key that ToStringDetails uses to look up the item's name in the items table. The
    ''' setter writes the value without checking that such an item exists.
    ''' </summary>
    Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Itemcode)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Itemcode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Itemcode = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' A NULL column reads back as an empty string, because LoadItem skips NULL values and the
    ''' field starts as an empty string.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movetext
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Movetext)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Movetext")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Movetext = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' ToStringDetails shows this value with the format #,##.00, followed by the currency name
    ''' taken from Coin.
    ''' </summary>
    Public Property Price(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Price
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Price
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Price)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Price")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Price = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Integer currency code that ToStringDetails passes to SharedFunctions.GetCoinName. The setter
    ''' does not check the code against any list.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Coin
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Coin)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Coin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Coin = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' ToStringDetails prints the exchange rate only when it differs from 1. So a rate of exactly 1
    ''' never appears in that text.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Coinrate)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Coinrate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Coinrate = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Integer key that ToStringDetails looks up in the clients table to show the client's name.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Client
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Client
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Client)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Client")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Client = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Like Movetext, a NULL column reads back as an empty string, and SaveData always overwrites
    ''' it on update.
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Remarks)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remarks = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Unlike SaveData, which never writes this column, this setter overwrites it with the DateTime
    ''' given.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As DateTime)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Servernow)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Servernow")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Written by SaveData, UpdateDataTable and this setter. Nothing else in this class reads it
    ''' beyond loading it into the record.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Scode)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Scode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' ToStringDetails casts this value to SystemEnums.EnumStatus before translating it. The cast
    ''' accepts any integer, so the setter imposes no range.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Query As New StringBuilder("Update ClientsSubscriptions set ")
                Dim Col As String = GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Status)
                Query.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(ClientsSubscriptions_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim _Con As SqlConnection = Nothing
                Dim _ExternalTrans As Boolean = False

                If IsNothing(DBTrans) Then
                    _Con = New SqlConnection(ConStr)
                Else
                    _Con = DBTrans.Connection
                    _ExternalTrans = True
                End If
                Using cmd As New SqlCommand(Query.ToString, _Con)
                    Query = Nothing
                    cmd.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If _ExternalTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            _Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If _ExternalTrans = False Then _Con.Close()
                    Catch ex As Exception
                        If _ExternalTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ClientsSubscriptions.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If _ExternalTrans = False Then _Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Status = value
                End If
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps each column to the name used in SQL text, parameter names and DataRow keys; for these
    ''' members the name equals the enum member's name. NoColumnName gives an empty string. Any
    ''' other value, such as an integer cast to EnumColumns, falls back to ToString, which for an
    ''' undefined value is its number.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Fromdate
                Return "Fromdate"
            Case EnumColumns.Todate
                Return "Todate"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Price
                Return "Price"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.Client
                Return "Client"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

    ' Private Function returns sort query from list of columns
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SqlQuery As New StringBuilder
        With SqlQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If SqlQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SqlQuery.ToString
    End Function

    ' Private Function returns sql query from list of search Criteria
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SqlQuery As New StringBuilder
        If Not IsNothing(Filters) AndAlso Filters.Count > 0 Then
            With SqlQuery
                Dim _ShowCriteria As Boolean = True
                For Each Filter As Criteria In Filters
                    _ShowCriteria = True
                    ' A disabled range is skipped entirely, including its connector and brackets.
                    ' So when it carries OpenBracket or CloseBracket, turning it off also drops
                    ' that parenthesis.
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        _ShowCriteria = CType(Filter.KeyValue, RangeInfo).Enable
                    End If
                    If _ShowCriteria Then
                        Select Case Filter.ConditionType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case SoftexDAO.EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operator text from GetOperation is written as
                                ' a function name wrapped around the column and the value. The
                                ' result has the shape operator(Column, @Param), closed further
                                ' down.
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName
                                'Do nothing
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        ' NO_Operation writes no operator. Combined with NoColumnName and No_DATA
                        ' it leaves only the connector and a bracket, for example ' and (', which
                        ' opens or closes a group on its own.
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                ' do nothing
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(Filter.ColName) & PList.Count
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' For Contains, the raw text is first rewritten by
                                        ' GetSearchQuery into a word search joined by And, Or or
                                        ' near. It is still bound as a parameter value, not
                                        ' written into the SQL.
                                        PList.Add(New SqlParameter(PName, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(PName, Filter.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' The text from GetSerialsStrFromList goes straight into the SQL,
                                ' and no parameter is added. The chosen operator must therefore
                                ' accept that text.
                                .Append(GetSerialsStrFromList(Filter.KeyValue))
                            Case EnumDataType.Int
                                ' Int values are written as literals. Getfilters runs before
                                ' GetDataTable's Try block, so a KeyValue that cannot convert to
                                ' Integer throws straight out of GetDataTable to its caller.
                                .Append(CType(Filter.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If _ShowCriteria Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' The two bounds are written as "From And To" parameters.
                                        ' For example, 10 and 20 give "@Price0 And @Price1".
                                        SqlQuery.Append("@" & GetColumnName(Filter.ColName) & PList.Count).Append(" And @").Append(GetColumnName(Filter.ColName) & (PList.Count + 1))
                                        ' PList.Count is read again after the first Add, so the
                                        ' two names come out consecutive and match the text
                                        ' written above. With three parameters already present, a
                                        ' Price range gives '@Price3 And @Price4'.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                                'do nothing
                            Case Else
                                ' Values of other data types go into the SQL as a parameter.
                                .Append("@" & GetColumnName(Filter.ColName) & PList.Count)
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return SqlQuery.ToString
    End Function

    ' Private Function used with Contains operation to return search condition including all words or any word
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Tokens() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Str2 As New StringBuilder
        Dim i As Integer = 0
        Dim _Exact As Boolean = False
        With Str2
            While i < Tokens.Length
                If i <> 0 Then
                    If _Exact Then
                        ' No ' near ' is written next to a quote that stands alone as a word. For
                        ' example, '" big car "' becomes '"big near car"', with the lone quotes
                        ' joined directly to the words.
                        If (Tokens(i - 1) <> """") And (Tokens(i) <> """") Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' Counts quote characters as the length lost when they are removed. An odd count
                ' switches the state, so a word such as 'it"s' also opens a quoted run.
                If (Tokens(i).Length - Tokens(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If _Exact Then   ' FOUND ANOTHER "
                        _Exact = False
                    Else
                        _Exact = True
                    End If
                End If
                Str2.Append(Tokens(i))
                i += 1
            End While
        End With
        Return Str2.ToString
    End Function
    ''' <summary>
    ''' Removes common English words, single letters and standalone single digits, matched
    ''' case-insensitively as whole words together with one optional space on each side. Each match
    ''' becomes a space, then runs of whitespace collapse and the ends are trimmed. For example,
    ''' "The price of a car" becomes "price car", while "10" is kept because no word boundary falls
    ''' between its digits.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim x As String = ("\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?")

        Dim y As String = Regex.Replace(s, x, " ", RegexOptions.IgnoreCase)
        y = System.Text.RegularExpressions.Regex.Replace(y, "\s+", " ")
        Return y.Trim
    End Function



    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean).
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Runs the cleanup once through Dispose(True), then stops the runtime from calling a
        ' finalizer for this object.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Set after the first Dispose and checked only there. The other members do not read it, so the
    ''' DAO keeps working after disposal, starting with an empty cache.
    ''' </summary>
    Private disposedValue As Boolean = False

    ''' <summary>
    ''' Builds a multi-line Arabic description of one subscription: serial, date range, client name,
    ''' item name, description, remarks, price with currency name, the exchange rate when it is not
    ''' 1, and the status name. Dates come from getdate applied to the integer Fromdate and Todate.
    ''' Names are looked up by serial in client and item tables obtained from OfflineStorageModule.
    ''' It is Shared, so it needs no DAO instance and opens no connection here.
    ''' </summary>
    Public Shared Function ToStringDetails(ByVal _Obj As ClientsSubscriptionInfo) As String
        Dim Details As New StringBuilder
        Dim Result As String
        With Details
            .Append("رقم الخدمة: ").Append(_Obj.Serial).Append(Environment.NewLine)
            .Append("من تاريخ:").Append(getdate(_Obj.Fromdate).ToShortDateString).Append(" إلى: ").Append(getdate(_Obj.Todate).ToShortDateString).Append(Environment.NewLine)
            ' The client table is requested with CType(1, EnumEncryptionMethod), and the item
            ' table with two empty strings and two False flags. Both lookups read the 'name'
            ' column of the row whose serial matches.
            .Append("إسم العميل: ").Append(GetDataBySerial(_Obj.Client, OfflineStorageModule.GetClientsTbl(CType(1, SoftexEngine.DifferentialCache.EnumEncryptionMethod)), "name")).Append(Environment.NewLine)
            .Append("إسم الصنف/الخدمة: ").Append(GetDataBySerial(_Obj.Itemcode, OfflineStorageModule.GetItemsTbl("", "", False, False), "name")).Append(Environment.NewLine)
            .Append("بيان الخدمة: ").Append(_Obj.Movetext).Append(Environment.NewLine)
            .Append("ملاحظات الخدمة: ").Append(_Obj.Remarks).Append(Environment.NewLine)
            ' The format #,##.00 uses the current culture's separators and always prints two
            ' decimals, but omits a leading zero below 1. So 1234.5 prints as '1,234.50' and 0.5
            ' as '.50'.
            .Append("سعر الخدمة: ").Append(_Obj.Price.ToString("#,##.00")).Append(" ").Append(SharedFunctions.GetCoinName(_Obj.Coin)).Append(Environment.NewLine)
            If _Obj.Coinrate <> 1 Then
                .Append("سعر الصرف: ").Append(_Obj.Coinrate.ToString("#,##.00")).Append(Environment.NewLine)
            End If
            ' The integer status is cast to SystemEnums.EnumStatus, which accepts any integer, and
            ' MC_Translation.GetStatusName supplies the text.
            .Append("حالة الخدمة: ").Append(MC_Translation.GetStatusName(CType(_Obj.Status, SystemEnums.EnumStatus)))
        End With
        Result = Details.ToString
        Details.Length = 0
        Return Result
    End Function

End Class
