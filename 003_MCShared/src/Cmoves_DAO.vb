' Reads and writes rows of the Cmoves table in SQL Server through Cmoves_DAO, building its SQL
' text in code and connecting with ConStr. A row travels as a cmoveInfo: LoadItem and the
' per-column properties read one row by Serial, and SaveData inserts or updates a whole row.
' GetDataTable and GetListDataObj run filtered, sorted and optionally paged selects built from
' Criteria and SortColumn lists, while the delete methods and UpdateDataTable change many rows at
' once. The instance caches one row in DataObj, which LoadItem replaces and the property getters
' and setters read and patch; the other writers leave it untouched. Methods given a SqlTransaction
' run on its connection, which must already be open, and never commit it; without one they use a
' connection of their own, and the multi-row writers begin and end a transaction themselves.
Imports System.Text
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient

''' <summary>
''' Each method creates or borrows a connection only for its own call, and the instance keeps no
''' connection field, so Dispose has only the cached row to release.
''' </summary>
Public Class Cmoves_DAO : Inherits SoftexDAO : Implements IDisposable
    ''' <summary>
    ''' Error_ is the first member and so the zero value, which is what DeleteItem's result holds
    ''' until a delete runs without an exception.
    ''' </summary>
    Public Enum EnumDeleteCmove
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Each member except NoColumnName names a column of the same spelling through GetColumnName.
    ''' GetDataTable's paging fallback looks up a member named Serial in this enum by reflection, so
    ''' renaming that member changes how unsorted pages are numbered.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Movedate
        Client
        Document
        Safemove
        Movetext
        Invoices
        Payments
        Discount
        Returned
        Movecode
        Guard
        Bankmove
        SourceDoc
        Recno
        Adjustment
        Servernow
        Groupkey
        Coin
        Coinrate
        Cc
        Activity
        Scode
        ''' <summary>
        ''' NoColumnName stands for no column at all; in a filter it leaves out the column text, so
        ''' that criterion's operator and value must form the condition by themselves.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Holds one Cmoves row. Readers fill only the columns they fetch and skip NULLs, so an unread
    ''' or NULL column keeps its default here: 0 for numbers, "" for Movetext and the Date default
    ''' for Servernow, and a 0 cannot tell NULL from a stored zero.
    ''' </summary>
    Public Class cmoveInfo
        Public Serial As Integer
        Public Movedate As Integer
        Public Client As Integer
        Public Document As Integer
        Public Safemove As Integer
        Public Movetext As String = ""
        Public Invoices As Decimal
        Public Payments As Decimal
        Public Discount As Decimal
        Public Returned As Decimal
        Public Movecode As Integer
        Public Guard As Integer
        Public Bankmove As Integer
        Public SourceDoc As Integer
        Public Recno As Integer
        Public Adjustment As Integer
        Public Servernow As Date
        Public Groupkey As Integer
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Cc As Integer
        Public Activity As Integer
        Public Scode As Integer
    End Class

    ''' <summary>
    ''' One condition of a where clause, turned into SQL by Getfilters. The enum fields set to
    ''' Nothing hold their enum's zero member, so a Criteria made with the empty constructor carries
    ''' those members until its fields are assigned.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only for Contains criteria on text, where GetSearchQuery uses it to join the words:
        ''' And_ gives "And" and OR_ gives "Or".
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The optional arguments default to an And_ connector, no brackets and And_ between search
        ''' words, so Criteria(Col, Type, Value, Op) ANDs its condition onto the ones before it.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, _
        ByVal DataType_ As EnumDataType, _
        ByVal Value As Object, _
        ByVal Operation_ As EnumOperation, _
        Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
        Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
        Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column : DataType = DataType_ : KeyValue = Value : Operation = Operation_ : ConditionType = CondType
            Position = ConditionPosition : ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One entry of an ORDER BY built by GetSortQuery; list order is sort priority, and IsDesc adds
    ''' " desc" to that column only.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col : IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Both arguments go to the base constructor; the methods here connect through ConStr one call
    ''' at a time, so constructing an instance opens nothing.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' One cached row per instance. Property getters return its fields for the Serial it holds,
    ''' and load any other Serial.
    ''' </summary>
    Private DataObj As cmoveInfo = Nothing
    ''' <summary>
    ''' Reads one row by Serial into a new cmoveInfo. When no row matches, the object comes back
    ''' with every field at its default, Serial included, so a Serial of 0 marks the miss; when the
    ''' query throws, the error is logged and Nothing comes back. With UpdateInternalObj True that
    ''' result, whichever it is, replaces the cached row, so a miss or failure also drops whatever
    ''' was cached before.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As cmoveInfo
        Dim Obj As New cmoveInfo
        Using Conn As New SqlConnection(ConStr)
            ' Serial is sent as a parameter, and select * returns every column. The reads below
            ' look each column up by the name GetColumnName gives, so a column missing from the
            ' table makes the lookup throw and the load fall into the Catch.
            Using Comm As New SqlCommand("select * from [" & "Cmoves" & "] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                Comm.Parameters.AddWithValue("@Serial", Serial)
                Dim Reader As SqlDataReader
                Try
                    Conn.Open()
                    Reader = Comm.ExecuteReader()
                    ' Only the first row returned is read; any later rows with the same Serial are
                    ' ignored.
                    If Reader.Read Then
                        ' Serial is copied from the argument rather than the reader, and only
                        ' after a row is found, which keeps it at 0 on a miss.
                        Obj.Serial = Serial
                        ' Each column is copied only when it is not DBNull, so NULL leaves the
                        ' field's default. CType converts the boxed value, and a stored value that
                        ' cannot convert throws and sends the whole load to the Catch.
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Movedate))) Then Obj.Movedate = CType(Reader.Item(GetColumnName(EnumColumns.Movedate)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Client))) Then Obj.Client = CType(Reader.Item(GetColumnName(EnumColumns.Client)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Document))) Then Obj.Document = CType(Reader.Item(GetColumnName(EnumColumns.Document)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Safemove))) Then Obj.Safemove = CType(Reader.Item(GetColumnName(EnumColumns.Safemove)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Movetext))) Then Obj.Movetext = CType(Reader.Item(GetColumnName(EnumColumns.Movetext)), String)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Invoices))) Then Obj.Invoices = CType(Reader.Item(GetColumnName(EnumColumns.Invoices)), Decimal)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Payments))) Then Obj.Payments = CType(Reader.Item(GetColumnName(EnumColumns.Payments)), Decimal)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Discount))) Then Obj.Discount = CType(Reader.Item(GetColumnName(EnumColumns.Discount)), Decimal)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Returned))) Then Obj.Returned = CType(Reader.Item(GetColumnName(EnumColumns.Returned)), Decimal)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Movecode))) Then Obj.Movecode = CType(Reader.Item(GetColumnName(EnumColumns.Movecode)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Guard))) Then Obj.Guard = CType(Reader.Item(GetColumnName(EnumColumns.Guard)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Bankmove))) Then Obj.Bankmove = CType(Reader.Item(GetColumnName(EnumColumns.Bankmove)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.SourceDoc))) Then Obj.SourceDoc = CType(Reader.Item(GetColumnName(EnumColumns.SourceDoc)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Recno))) Then Obj.Recno = CType(Reader.Item(GetColumnName(EnumColumns.Recno)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Adjustment))) Then Obj.Adjustment = CType(Reader.Item(GetColumnName(EnumColumns.Adjustment)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Servernow))) Then Obj.Servernow = CType(Reader.Item(GetColumnName(EnumColumns.Servernow)), Date)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Groupkey))) Then Obj.Groupkey = CType(Reader.Item(GetColumnName(EnumColumns.Groupkey)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Coin))) Then Obj.Coin = CType(Reader.Item(GetColumnName(EnumColumns.Coin)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Coinrate))) Then Obj.Coinrate = CType(Reader.Item(GetColumnName(EnumColumns.Coinrate)), Decimal)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Cc))) Then Obj.Cc = CType(Reader.Item(GetColumnName(EnumColumns.Cc)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Activity))) Then Obj.Activity = CType(Reader.Item(GetColumnName(EnumColumns.Activity)), Integer)
                        If Not IsDBNull(Reader.Item(GetColumnName(EnumColumns.Scode))) Then Obj.Scode = CType(Reader.Item(GetColumnName(EnumColumns.Scode)), Integer)
                    End If
                    Reader.Close()
                    Reader = Nothing
                    Conn.Close()
                Catch ex As Exception
                    LogError(ex, " :: Cmoves.LoadItem")
                    ' Nothing replaces the partly filled object so a failed read cannot pass for a
                    ' row; the property getters hand this result to CheckLoaded.
                    Obj = Nothing
                End Try
            End Using
        End Using
        ' Example: DataObj holds Serial 7, then LoadItem(9) misses; DataObj now holds an empty
        ' object with Serial 0, so the next read of Serial 7 through a property goes back to the
        ' database.
        If UpdateInternalObj Then DataObj = Obj
        Return Obj
    End Function

    ''' <summary>
    ''' Writes one whole row: Serial 0 inserts a new row and takes its identity, and any other
    ''' Serial updates the row with that Serial. All 22 data columns are always written, so a caller
    ''' changing one column must pass the others unchanged. The cached DataObj is not touched, so a
    ''' cached copy of the same Serial keeps its old values. Statement failures are reported in the
    ''' SaveResult rather than thrown.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Client As Integer, ByVal Document As Integer, ByVal Safemove As Integer, ByVal Movetext As String, ByVal Invoices As Decimal, ByVal Payments As Decimal, ByVal Discount As Decimal, ByVal Returned As Decimal, ByVal Movecode As Integer, ByVal Guard As Integer, ByVal Bankmove As Integer, ByVal SourceDoc As Integer, ByVal Recno As Integer, ByVal Adjustment As Integer, ByVal Servernow As Date, ByVal Groupkey As Integer, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Cc As Integer, ByVal Activity As Integer, ByVal Scode As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Results As New SaveResult
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        ' In this one-line If both statements after Else belong to the Else branch, so IsInTrans
        ' is True only when a transaction was passed; the same pattern recurs in each writer
        ' below. A passed transaction's connection is borrowed as it is and must already be open.
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True

        Dim QueryStr As New StringBuilder
        ' Serial decides the statement: 0 means a new row, anything else an update of that Serial.
        If Serial = 0 Then
            ' Serial is left out of the column list because the database assigns it, and
            ' @@identity then hands the new value to the output parameter @newcode. @@identity is
            ' the last identity made in the session, which includes identities made by triggers
            ' fired by the insert.
            QueryStr.Append("Insert Into " & "Cmoves" & " ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Client)).Append("],[").Append(GetColumnName(EnumColumns.Document)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Invoices)).Append("],[").Append(GetColumnName(EnumColumns.Payments)).Append("],[").Append(GetColumnName(EnumColumns.Discount)).Append("],[").Append(GetColumnName(EnumColumns.Returned)).Append("],[").Append(GetColumnName(EnumColumns.Movecode)).Append("],[").Append(GetColumnName(EnumColumns.Guard)).Append("],[").Append(GetColumnName(EnumColumns.Bankmove)).Append("],[").Append(GetColumnName(EnumColumns.SourceDoc)).Append("],[").Append(GetColumnName(EnumColumns.Recno)).Append("],[").Append(GetColumnName(EnumColumns.Adjustment)).Append("],[").Append(GetColumnName(EnumColumns.Servernow)).Append("],[").Append(GetColumnName(EnumColumns.Groupkey)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Cc)).Append("],[").Append(GetColumnName(EnumColumns.Activity)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("]) Values (@Movedate,@Client,@Document,@Safemove,@Movetext,@Invoices,@Payments,@Discount,@Returned,@Movecode,@Guard,@Bankmove,@SourceDoc,@Recno,@Adjustment,@Servernow,@Groupkey,@Coin,@Coinrate,@Cc,@Activity,@Scode) set @newcode=@@identity")
        Else
            ' The update matches the row by Serial; an update that matches no row completes
            ' without error and is still reported as a success.
            QueryStr.Append("UPDATE " & "Cmoves" & " SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Client)).Append("]= @Client,[").Append(GetColumnName(EnumColumns.Document)).Append("]= @Document,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Invoices)).Append("]= @Invoices,[").Append(GetColumnName(EnumColumns.Payments)).Append("]= @Payments,[").Append(GetColumnName(EnumColumns.Discount)).Append("]= @Discount,[").Append(GetColumnName(EnumColumns.Returned)).Append("]= @Returned,[").Append(GetColumnName(EnumColumns.Movecode)).Append("]= @Movecode,[").Append(GetColumnName(EnumColumns.Guard)).Append("]= @Guard,[").Append(GetColumnName(EnumColumns.Bankmove)).Append("]= @Bankmove,[").Append(GetColumnName(EnumColumns.SourceDoc)).Append("]= @SourceDoc,[").Append(GetColumnName(EnumColumns.Recno)).Append("]= @Recno,[").Append(GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment,[").Append(GetColumnName(EnumColumns.Servernow)).Append("]= @Servernow,[").Append(GetColumnName(EnumColumns.Groupkey)).Append("]= @Groupkey,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Cc)).Append("]= @Cc,[").Append(GetColumnName(EnumColumns.Activity)).Append("]= @Activity,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode where Serial=@Serial")
        End If

        Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
            QueryStr = Nothing
            Comm.CommandType = CommandType.Text
            Dim Params As SqlParameterCollection = Comm.Parameters
            ' @Serial is added for both statements, though the insert text never references it.
            ' Parameter names are built from GetColumnName, so they must stay equal to the names
            ' written literally into the SQL above.
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Invoices), Invoices)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Payments), Payments)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Discount), Discount)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Returned), Returned)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Movecode), Movecode)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Guard), Guard)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Bankmove), Bankmove)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.SourceDoc), SourceDoc)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Recno), Recno)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Adjustment), Adjustment)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Servernow), Servernow)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Groupkey), Groupkey)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Activity), Activity)
            Params.AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
            ' @newcode is declared for both statements, but only the insert assigns it; the update
            ' leaves it unset, which is why it is read only when Serial is 0.
            Params.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            Params = Nothing
            ' A command on a connection with a pending local transaction must be enlisted in it,
            ' or SqlClient refuses to run it.
            If IsInTrans Then Comm.Transaction = DBTrans
            Try
                ' Only a connection created here is opened; a borrowed one is used in whatever
                ' state the caller left it.
                If Not IsInTrans Then Conn.Open()
                Comm.ExecuteNonQuery()
                ' Example: SaveData(0, ...) when the next identity is 101 sets Serial to 101 and
                ' returns it in the result; SaveData(101, ...) updates row 101 and returns 101.
                If Serial = 0 Then Serial = CType(Comm.Parameters("@newcode").Value, Integer)
                If Not IsInTrans Then Conn.Close()
                Results.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Cmoves.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index and is reported as
                ' SavedBefore; any other SQL error, and any other exception below, gives Error_.
                ' The key is 0 in both cases, and inside a transaction nothing is thrown, so the
                ' caller must check the result before committing.
                If ex.Number = 2601 Then Results.Finish(0, Result.SavedBefore, "") Else Results.Finish(0, Result.Error_, "")
            Catch ex As Exception
                LogError(ex, " ::Cmoves.SaveData")
                Results.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed; the caller's connection stays open
                ' for the rest of its transaction.
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return Results
    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial. Without a transaction it returns Success or Error_;
    ''' inside one, a failure is logged and thrown as a new Exception, so the loop in
    ''' DeleteSomeItems stops and the transaction's owner sees it. The cached DataObj is not
    ''' cleared, so a cached copy of the deleted row can still be read through the getters.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteCmove
        Dim Deleted As EnumDeleteCmove = Nothing
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True

        ' The Serial column name is written literally here rather than through GetColumnName.
        Using Comm As New SqlCommand("DELETE FROM " & "Cmoves" & " WHERE Serial=@Serial", Conn)
            Comm.CommandType = CommandType.Text
            Dim Params As SqlParameterCollection = Comm.Parameters
            Params.AddWithValue("@Serial", Serial)
            Params = Nothing
            Try
                ' Here the one-line If picks one action: enlist in the caller's transaction, or
                ' open the connection created above.
                If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                Comm.ExecuteNonQuery()
                If Not IsInTrans Then Conn.Close()
                ' Success is set once the statement completes, whatever number of rows it removed,
                ' so a Serial with no row also gives Success.
                Deleted = EnumDeleteCmove.Success
            Catch ex As Exception
                LogError(ex, " ::Cmoves.DeleteItem")
                ' The new Exception carries no message and no inner exception; the details exist
                ' only in the log entry written just before.
                If IsInTrans Then Throw New Exception Else Deleted = EnumDeleteCmove.Error_
            Finally
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return Deleted
    End Function

    ''' <summary>
    ''' Deletes every listed Serial as one unit. Without a transaction it opens a connection, begins
    ''' a transaction, deletes in list order and commits, or on the first failure rolls everything
    ''' back and returns False. With a transaction it only runs the deletes in it and throws on
    ''' failure, leaving commit or rollback to the caller. An empty list commits an empty
    ''' transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
        Try
            ' Both statements after Then run only when no transaction was passed. Because DBTrans is
            ' ByRef, a caller that passed Nothing holds the transaction started here during the
            ' call; it is set back to Nothing once committed or rolled back.
            If Not IsInTrans Then Conn.Open() : DBTrans = Conn.BeginTransaction
            For Each Serial As Integer In Serials
                ' DeleteItem always receives a transaction here, so a failure arrives as an
                ' exception; the check against Success turns any other result into one too,
                ' sending control to the Catch.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteCmove.Success Then Throw New Exception
            Next
            ' Commit, clearing the ByRef argument and closing the connection all belong to this
            ' one-line If, so a caller's transaction is never committed here.
            If Not IsInTrans Then DBTrans.Commit() : DBTrans = Nothing : Conn.Close()
            Res = True
        Catch ex As Exception
            LogError(ex, " ::Cmoves.DeleteSomeItems")
            Res = False
            ' With a caller's transaction the Throw leaves at once and the two lines after it do
            ' not run, so the caller keeps its DBTrans and connection to roll back. Otherwise the
            ' transaction begun here is rolled back if it was begun at all; it is still Nothing
            ' when opening the connection failed.
            If IsInTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Conn.Dispose()
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Selects the Serials that match Filters, then deletes them through the list overload. With a
    ''' transaction, the select and the deletes share it; without one, the select runs on a
    ''' connection of its own and the deletes then run in a new transaction, so rows that come to
    ''' match between the two steps are not deleted. No matching row gives an empty list, which
    ''' deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim ColsList As New List(Of EnumColumns)
        ColsList.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Only the Serial column is fetched; the blank arguments leave paging, row limit, sorting,
        ' random order and grouping off.
        Dim Ds As DataSet = GetDataTable(ColsList, Filters, , , , , , DBTrans)
        ' Without a transaction GetDataTable logs its own errors and can return a DataSet with no
        ' tables; that case is reported as False before any delete runs.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            Serials.Add(CType(Row.Item(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then Res = True
        Return Res
    End Function

    ''' <summary>
    ''' Builds and runs one select on Cmoves and returns its result sets as tables named d0, d1 and
    ''' so on. Without paging there is one table of the chosen columns; with paging, d0 holds the
    ''' rows of the requested RowNumber range and d1 one row whose RowsCount counts every row the
    ''' filters match. Rows with Serial 0 are always excluded. Errors are logged and give whatever
    ''' was filled, possibly no table, unless a transaction was passed, in which case they are
    ''' thrown.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
            ByVal Filters As List(Of Criteria), _
            Optional ByVal RowNumber As RangeInfo = Nothing, _
            Optional ByVal ResultsCount As Integer = 0, _
            Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
            Optional ByVal RandomResults As Boolean = False, _
            Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
            Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        Dim QueryStr As New StringBuilder
        Dim ParamsList As New List(Of SqlParameter)
        Dim IsEnablePager As Boolean = False
        ' Paging needs a RowNumber whose Enable is True; Nothing or a disabled range gives a plain
        ' select.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then IsEnablePager = True

        With QueryStr
            ' The row limit goes into this select only when paging is off; in the paged form it is
            ' applied to the outer select over tbl instead, so it limits the page and not the
            ' numbered set.
            If IsEnablePager Then .Append("with tbl as (select ") Else .Append("select ") : If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")

            For Each ColName As EnumColumns In Cols
                ' Column names are written without brackets here, unlike the sort and insert code,
                ' and each is followed by a comma.
                .Append(GetColumnName(ColName)).Append(",")
            Next

            If IsEnablePager Then
                .Append("Row_number() over ( order by ")
                Dim OrderSerial As Boolean = True
                ' The first Else belongs to the inner If and the second to the outer one, so
                ' OrderSerial turns False both for no list and for an empty list. GetSortQuery's
                ' text starts with " order by ", which is cut off to leave only the column list
                ' inside OVER. Example: one SortColumn(Movedate, True) gives "Row_number() over (
                ' order by [Movedate] desc) as 'RowNumber'".
                If Not IsNothing(SortColumns) Then If SortColumns.Count > 0 Then .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length)) Else OrderSerial = False Else OrderSerial = False
                If Not OrderSerial Then
                    ' With no sort columns, the row number falls back to ordering by the serial
                    ' column when EnumColumns has a member named Serial, in any letter case. It
                    ' falls back to the first requested column only when no such member exists or a
                    ' group by leaves serial out.
                    Dim Arr() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Arr.Length - 1
                        If Arr(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderSerial = True
                            Exit For
                        End If
                    Next
                    ' Cols(0) is read only when the Serial fallback is not taken; Cols must then
                    ' hold at least one column, or this line throws before any SQL is sent.
                    If OrderSerial = False Then .Append(GetColumnName(Cols(0)))
                End If
                ' In the paged form the comma after the last requested column is kept, because
                ' RowNumber follows it as the final select item.
                .Append(") as 'RowNumber'")
            Else
                ' Without paging the trailing comma is dropped. Example: Cols Serial and Client
                ' give "select Serial,Client".
                .Remove(.Length - 1, 1)
            End If
            ' The fixed condition Serial<>0 gives every filter a where clause to join onto, which
            ' is why each criterion starts with its own connector. An OR_ criterion joins by SQL
            ' precedence, where AND binds before OR, unless its Position brackets it.
            .Append(" From [" & "Cmoves" & "] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters fills ParamsList with the parameters it names in the text, and the same
            ' list is attached to the command before it runs.
            .Append(Getfilters(Filters, ParamsList))
            ' Group by names are comma-joined and the last comma removed; with grouping, every
            ' requested column must be grouped or aggregated for SQL Server to accept the select.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each Column As EnumColumns In GroupBy
                    .Append(GetColumnName(Column)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not IsEnablePager Then
                ' Without paging the ORDER BY comes last; an empty sort list without random order
                ' adds nothing, leaving row order to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' TStr keeps the whole text so far, from "with tbl as (" through ")select ", so
                ' the count statement at the end can repeat the same CTE; a CTE belongs only to
                ' the statement right after it.
                Dim TStr As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' FromValue and ToValue are written as integer literals, and BETWEEN includes
                    ' both ends. Example: 11 and 20 return rows 11 to 20, ten rows; adding
                    ' ResultsCount 5 keeps rows 11 to 15, since the outer select is ordered by
                    ' RowNumber.
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If

                .Append(" order by RowNumber")
                ' The second statement counts all rows the CTE numbers, not just the page.
                ' Example: 237 matching rows and the range 11 to 20 give ten rows in d0 and
                ' RowsCount 237 in d1.
                .Append(";").Append(TStr).Append(" count(*) as RowsCount from tbl")
                TStr = Nothing
            End If
        End With

        Dim Res As New DataSet("D")
        Dim Conn As SqlConnection = Nothing
        ' A passed transaction supplies the connection; otherwise a new one is created and left
        ' closed, and Fill opens it for the call and closes it again.
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection
        Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
            QueryStr = Nothing
            If ParamsList.Count > 0 Then
                For Each Param As SqlParameter In ParamsList
                    Comm.Parameters.Add(Param)
                Next
                ParamsList.Clear()
            End If
            ParamsList = Nothing
            If Not IsNothing(DBTrans) Then Comm.Transaction = DBTrans
            Using Adapt As New SqlDataAdapter(Comm)
                Try
                    Adapt.Fill(Res)
                    For i As Integer = 0 To Res.Tables.Count - 1
                        ' Tables are renamed by position, d0 for the first result set and d1 for
                        ' the second, so callers can find them by name.
                        Res.Tables(i).TableName = "d" & CStr(i)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Cmoves.GetDataTable")
                    ' Inside a transaction the error is thrown with the full exception text as its
                    ' message, so the caller can roll back; outside one the partly filled or empty
                    ' DataSet is returned.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Sends a DataTable's pending changes to Cmoves in one transaction: Added rows are inserted
    ''' with the listed Columns, Modified rows updated by PrimaryColumn, Deleted rows removed
    ''' through DeleteItem, and Unchanged or Detached rows skipped. The table's column names must
    ''' equal the names GetColumnName gives. Without a transaction it begins, commits or rolls back
    ''' its own and returns True or False; with one it throws on failure and leaves the ending to
    ''' the caller.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, _
            ByVal Columns As List(Of EnumColumns), _
            ByVal PrimaryColumn As EnumColumns, _
            Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Both statements are built once from Columns and reused for every row. Example: Columns
        ' Client and Movetext with PrimaryColumn Serial give "Insert Into Cmoves
        ' ([Client],[Movetext]) values (@Client,@Movetext); set @newcode=@@identity" and "Update
        ' Cmoves set Client=@Client,Movetext=@Movetext where Serial=@Serial".
        Dim InsertStr As New StringBuilder("Insert Into " & "Cmoves" & " (")
        Dim UpdateStr As New StringBuilder("Update " & "Cmoves" & " set ")
        Dim ValuesStr As New StringBuilder
        For Each ColName As EnumColumns In Columns
            InsertStr.Append("[").Append(GetColumnName(ColName)).Append("]").Append(",")
            ' ValuesStr puts the comma before each name after the first, so it needs no trailing
            ' comma removed.
            If ValuesStr.Length <> 0 Then ValuesStr.Append(",")
            ValuesStr.Append("@").Append(GetColumnName(ColName))
            UpdateStr.Append(GetColumnName(ColName)).Append("=").Append("@").Append(GetColumnName(ColName)).Append(",")
        Next
        InsertStr.Remove(InsertStr.Length - 1, 1) : InsertStr.Append(") values (").Append(ValuesStr.ToString).Append("); set @newcode=@@identity")
        ValuesStr = Nothing
        UpdateStr.Remove(UpdateStr.Length - 1, 1) : UpdateStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))

        Dim Res As Boolean = False
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True

        Using Comm As New SqlCommand("", Conn)
            Try
                ' Same one-line If as in DeleteSomeItems: opening the connection and beginning the
                ' transaction happen together, and only when no transaction was passed.
                If Not IsInTrans Then Conn.Open() : DBTrans = Conn.BeginTransaction
                ' One command is reused for every row and enlisted once; only its text and
                ' parameters change per row.
                Comm.Transaction = DBTrans
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then Comm.CommandText = InsertStr.ToString Else Comm.CommandText = UpdateStr.ToString
                            With Comm.Parameters
                                ' Clearing first matters because the command is shared; without it
                                ' the previous row's parameters would remain and their names would
                                ' repeat.
                                .Clear()
                                ' Each value is read by column name from the row's current
                                ' version; DBNull values are sent as NULL.
                                For Each ColName As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(ColName), Row.Item(GetColumnName(ColName)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' For a Modified row the where clause reads the primary
                                    ' column's current value, so a row whose key was edited is
                                    ' matched by its new key.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Comm.ExecuteNonQuery()
                            ' The new identity is written into the row's Serial column whatever
                            ' PrimaryColumn is, so the table needs a Serial column when it has
                            ' Added rows. RowState is not changed here; the rows keep their Added
                            ' or Modified state after the call.
                            If Row.RowState = DataRowState.Added Then Row.Item(GetColumnName(EnumColumns.Serial)) = Comm.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes from
                            ' the original version. DeleteItem throws here because it runs inside
                            ' the transaction.
                            DeleteItem(CType(Row.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), Integer), DBTrans)
                    End Select
                Next
                ' The commit comes only after every row succeeds; when the transaction was begun
                ' here, one failing row rolls back all the rows before it.
                If Not IsInTrans Then DBTrans.Commit() : DBTrans = Nothing : Conn.Close()
                Res = True
            Catch ex As Exception
                LogError(ex, " ::Cmoves.UpdateDataTable")
                Res = False
                ' As in DeleteSomeItems, the Throw skips the lines after it and leaves the
                ' caller's transaction and connection in place; DBTrans reaches the caller as
                ' Nothing only when this method owned the transaction.
                If IsInTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Conn.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Runs GetDataTable and turns each row of its first table into a cmoveInfo, copying only the
    ''' columns in Cols; every other field keeps its default. No transaction is passed and random
    ''' order is off. When the query failed and left no table, reading Tables(0) throws and the
    ''' Catch returns Nothing; a query that matches nothing gives an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), _
        ByVal Filters As List(Of Criteria), _
        Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, _
        Optional ByVal ResultsCount As Integer = 0, _
        Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
        Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of cmoveInfo)

        Dim List As New List(Of cmoveInfo)

        Try
            ' With paging, d0 holds the page and its RowNumber column is ignored because it is not
            ' in Cols; the count in d1 is not read.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim Obj As New cmoveInfo
                ' Each requested column is read by its GetColumnName name, so Cols must list only
                ' columns the select returned; a NULL value leaves the field at its default.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Serial = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Movedate
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Movedate = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Client
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Client = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Document
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Document = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Safemove
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Safemove = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Movetext
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Movetext = CType(Row.Item(GetColumnName(Col)), String)
                        Case EnumColumns.Invoices
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Invoices = CType(Row.Item(GetColumnName(Col)), Decimal)
                        Case EnumColumns.Payments
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Payments = CType(Row.Item(GetColumnName(Col)), Decimal)
                        Case EnumColumns.Discount
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Discount = CType(Row.Item(GetColumnName(Col)), Decimal)
                        Case EnumColumns.Returned
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Returned = CType(Row.Item(GetColumnName(Col)), Decimal)
                        Case EnumColumns.Movecode
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Movecode = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Guard
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Guard = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Bankmove
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Bankmove = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.SourceDoc
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.SourceDoc = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Recno
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Recno = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Adjustment
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Adjustment = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Servernow = CType(Row.Item(GetColumnName(Col)), Date)
                        Case EnumColumns.Groupkey
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Groupkey = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Coin
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Coin = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Coinrate = CType(Row.Item(GetColumnName(Col)), Decimal)
                        Case EnumColumns.Cc
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Cc = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Activity
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Activity = CType(Row.Item(GetColumnName(Col)), Integer)
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row.Item(GetColumnName(Col))) Then Obj.Scode = CType(Row.Item(GetColumnName(Col)), Integer)
                    End Select
                Next
                List.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Cmoves.GetListDataObj")
            ' Nothing, not an empty list, marks a failure, so callers must test for Nothing before
            ' counting items.
            List = Nothing
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Packs the arguments into a new cmoveInfo without any database access and without touching
    ''' the cached row; the argument order matches SaveData's, minus the transaction.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Client As Integer, ByVal Document As Integer, ByVal Safemove As Integer, ByVal Movetext As String, ByVal Invoices As Decimal, ByVal Payments As Decimal, ByVal Discount As Decimal, ByVal Returned As Decimal, ByVal Movecode As Integer, ByVal Guard As Integer, ByVal Bankmove As Integer, ByVal SourceDoc As Integer, ByVal Recno As Integer, ByVal Adjustment As Integer, ByVal Servernow As Date, ByVal Groupkey As Integer, ByVal Coin As Integer, ByVal Coinrate As Decimal, ByVal Cc As Integer, ByVal Activity As Integer, ByVal Scode As Integer) As cmoveInfo
        Dim Obj As New cmoveInfo : With Obj
            .Serial = Serial
            .Movedate = Movedate
            .Client = Client
            .Document = Document
            .Safemove = Safemove
            .Movetext = Movetext
            .Invoices = Invoices
            .Payments = Payments
            .Discount = Discount
            .Returned = Returned
            .Movecode = Movecode
            .Guard = Guard
            .Bankmove = Bankmove
            .SourceDoc = SourceDoc
            .Recno = Recno
            .Adjustment = Adjustment
            .Servernow = Servernow
            .Groupkey = Groupkey
            .Coin = Coin
            .Coinrate = Coinrate
            .Cc = Cc
            .Activity = Activity
            .Scode = Scode
        End With
        Return Obj
    End Function

    ''' <summary>
    ''' Default property: for an instance D, D(7) reads the Movedate of Serial 7 and D(7) = 5 writes
    ''' it. Like each per-column property below, its getter reads through the one cached row and its
    ''' setter writes a single column.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' The cached value is returned only when DataObj holds Serial; otherwise the row is
            ' loaded. A failed load returns Nothing, and CheckLoaded then throws.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movedate Else Return CheckLoaded(LoadItem(Serial), Serial).Movedate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Movedate)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                ' The statement updates one column of one row, with Serial written as a literal
                ' and the value sent as a parameter. Example: Serial 42 and value 5 give "Update
                ' Cmoves set [Movedate]=@Movedate where Serial=42" with @Movedate = 5.
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        ' Inside a transaction the failure is thrown before LogError runs, so it
                        ' is not logged here. Outside one, it is logged and then thrown.
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Movedate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            ' The cache is updated even when UpdateDB is False, but not after a failed write.
            ' UpdateDB False therefore changes only the cached value.
            If UpdateInternalObj Then
                ' Only a cache that already holds Serial is updated; otherwise the next read loads
                ' the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Worked trace: after LoadItem(7), Client(7) returns DataObj.Client with no query; Client(8)
    ''' loads Serial 8, which replaces the cache, so a following Client(7) queries again.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Client Else Return CheckLoaded(LoadItem(Serial), Serial).Client
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Client)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Client")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Client = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With UpdateDB False and UpdateInternalObj True, setting Document(7) changes only the cached
    ''' copy when it holds Serial 7; the database keeps its value, and the change is lost once
    ''' another Serial is loaded.
    ''' </summary>
    Public Property Document(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Document Else Return CheckLoaded(LoadItem(Serial), Serial).Document
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Document)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Document")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter reports nothing when no row has the given Serial: the update changes no row and
    ''' raises no error.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Safemove Else Return CheckLoaded(LoadItem(Serial), Serial).Safemove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Safemove)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Safemove")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safemove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The text is sent through AddWithValue as a string parameter; a Nothing value leaves the
    ''' parameter without a value, which SQL Server rejects as not supplied, so the setter throws.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movetext Else Return CheckLoaded(LoadItem(Serial), Serial).Movetext
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Movetext)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Movetext")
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
    ''' AddWithValue types the parameter from the Decimal value it is given.
    ''' </summary>
    Public Property Invoices(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Invoices Else Return CheckLoaded(LoadItem(Serial), Serial).Invoices
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Invoices)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Invoices")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Invoices = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' DBTrans is ByVal here, unlike the methods above: the setter only enlists in a passed
    ''' transaction and never begins, commits or clears one, nor opens or closes its connection.
    ''' </summary>
    Public Property Payments(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Payments Else Return CheckLoaded(LoadItem(Serial), Serial).Payments
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Payments)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Payments")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Payments = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Each assignment is its own UPDATE, so changing several columns of one row this way takes one
    ''' round trip per column, while SaveData writes them all in one statement.
    ''' </summary>
    Public Property Discount(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Discount Else Return CheckLoaded(LoadItem(Serial), Serial).Discount
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Discount)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Discount")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A write failure comes out of this setter as an exception, unlike SaveData's result object,
    ''' so code that sets several columns in turn needs its own Try to know which ones were written.
    ''' </summary>
    Public Property Returned(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Returned Else Return CheckLoaded(LoadItem(Serial), Serial).Returned
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Returned)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Returned")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Returned = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading any column of another Serial loads that row into the cache, so edits made to the
    ''' cache with UpdateDB False are discarded at that point.
    ''' </summary>
    Public Property Movecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movecode Else Return CheckLoaded(LoadItem(Serial), Serial).Movecode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Movecode)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Movecode")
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
    ''' The cache is matched by Serial alone, and DeleteItem and SaveData do not touch it, so after
    ''' either of them the getter can still return the values cached before.
    ''' </summary>
    Public Property Guard(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Guard Else Return CheckLoaded(LoadItem(Serial), Serial).Guard
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Guard)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Guard")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Guard = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reading Bankmove for a Serial other than the cached one costs a full-row select, since
    ''' LoadItem fetches every column even though only one is returned.
    ''' </summary>
    Public Property Bankmove(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Bankmove Else Return CheckLoaded(LoadItem(Serial), Serial).Bankmove
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Bankmove)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Bankmove")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bankmove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' With UpdateInternalObj False and UpdateDB True, the row changes but a cache holding this
    ''' Serial keeps the old SourceDoc, and the getter returns it until another load.
    ''' </summary>
    Public Property SourceDoc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.SourceDoc Else Return CheckLoaded(LoadItem(Serial), Serial).SourceDoc
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.SourceDoc)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.SourceDoc")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SourceDoc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Serial 0 matches the cache left by a load that found no row, so Recno(0) then returns 0 from
    ''' that empty object without querying.
    ''' </summary>
    Public Property Recno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Recno Else Return CheckLoaded(LoadItem(Serial), Serial).Recno
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Recno)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Recno")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Recno = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' A write to Serial 0 targets rows whose Serial is 0, which GetDataTable always filters out of
    ''' its results.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Adjustment Else Return CheckLoaded(LoadItem(Serial), Serial).Adjustment
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Adjustment)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Adjustment")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Adjustment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value goes through AddWithValue as a Date, which SqlClient sends as datetime; a Date
    ''' left at its default, as LoadItem leaves it for a NULL column, falls outside datetime's range
    ''' and the write fails.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow Else Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Servernow)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Servernow")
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
    ''' A failed write is thrown as a new Exception that keeps the original message and carries the
    ''' original exception as InnerException, so callers can still inspect the SqlException.
    ''' </summary>
    Public Property Groupkey(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Groupkey Else Return CheckLoaded(LoadItem(Serial), Serial).Groupkey
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Groupkey)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Groupkey")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsInTrans Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Groupkey = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Inside a transaction the write is undone if the caller rolls back, but the cached value set
    ''' below is not.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coin Else Return CheckLoaded(LoadItem(Serial), Serial).Coin
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Coin)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Coin")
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
    ''' With UpdateDB False the setter has an effect only when UpdateInternalObj is True and the
    ''' cache holds the given Serial; otherwise the call does nothing.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Coinrate Else Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Coinrate)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Coinrate")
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

    Public Property Cc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Cc Else Return CheckLoaded(LoadItem(Serial), Serial).Cc
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Cc)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Cc")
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

    Public Property Activity(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Activity Else Return CheckLoaded(LoadItem(Serial), Serial).Activity
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Activity)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Activity")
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
    ''' Each column appears in EnumColumns, cmoveInfo, GetColumnName, LoadItem, SaveData, GetObject,
    ''' GetListDataObj and a property like this one, so adding or removing a column touches all of
    ''' them.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode Else Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String = GetColumnName(EnumColumns.Scode)
                Dim QueryStr As New StringBuilder("Update " & "Cmoves" & " set ")
                QueryStr.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim IsInTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
                Using Comm As New SqlCommand(QueryStr.ToString(), Conn)
                    QueryStr = Nothing
                    Comm.Parameters.AddWithValue("@" & Col, value)
                    Try
                        If IsInTrans Then Comm.Transaction = DBTrans Else Conn.Open()
                        Comm.ExecuteNonQuery()
                        If Not IsInTrans Then Conn.Close()
                    Catch ex As Exception
                        If IsInTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Cmoves.Scode")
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
    ''' Maps each member to the name written into the SQL and used to read result columns; apart
    ''' from the literal Serial in a few statements, column names reach the SQL only from here.
    ''' Example: EnumColumns.Coinrate gives "Coinrate".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Client : Return "Client"
            Case EnumColumns.Document : Return "Document"
            Case EnumColumns.Safemove : Return "Safemove"
            Case EnumColumns.Movetext : Return "Movetext"
            Case EnumColumns.Invoices : Return "Invoices"
            Case EnumColumns.Payments : Return "Payments"
            Case EnumColumns.Discount : Return "Discount"
            Case EnumColumns.Returned : Return "Returned"
            Case EnumColumns.Movecode : Return "Movecode"
            Case EnumColumns.Guard : Return "Guard"
            Case EnumColumns.Bankmove : Return "Bankmove"
            Case EnumColumns.SourceDoc : Return "SourceDoc"
            Case EnumColumns.Recno : Return "Recno"
            Case EnumColumns.Adjustment : Return "Adjustment"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Groupkey : Return "Groupkey"
            Case EnumColumns.Coin : Return "Coin"
            Case EnumColumns.Coinrate : Return "Coinrate"
            Case EnumColumns.Cc : Return "Cc"
            Case EnumColumns.Activity : Return "Activity"
            Case EnumColumns.Scode : Return "Scode"
            ' NoColumnName gives an empty string; Getfilters tests for the member itself and
            ' writes no column.
            Case EnumColumns.NoColumnName : Return ""
            ' A value outside the enum, such as CType(99, EnumColumns), falls here and returns its
            ' number as text, "99".
            Case Else : Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds the ORDER BY text with bracketed names in list order. Example: SortColumn(Movedate,
    ''' True) and SortColumn(Client) give " order by [Movedate] desc,[Client]"; with RandomResults
    ''' ",newid()" follows, and with no sort columns RandomResults alone gives " order by newid() ".
    ''' No columns and no random order give an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortStr As New StringBuilder
        With SortStr
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each sCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(sCol.Column)).Append("]").Append(IIf(sCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' The Else belongs to the inner If, so nothing is added when RandomResults is False;
            ' newid() yields a new random value per row, which shuffles rows or breaks ties among
            ' equal sort keys.
            If RandomResults Then If SortStr.Length > 0 Then .Append(",").Append("newid()") Else .Append(" order by newid() ")
        End With
        Return SortStr.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim FilterStr As New StringBuilder
        If Not IsNothing(Filters) Then
            With FilterStr
                Dim IsValid As Boolean = True
                For Each Cr As Criteria In Filters
                    IsValid = True
                    ' A RangeValues criterion whose RangeInfo is disabled is skipped entirely,
                    ' connector and brackets included, so a bracket it carries is not written.
                    If Cr.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Cr.KeyValue) Then IsValid = CType(Cr.KeyValue, RangeInfo).Enable
                    If IsValid Then
                        ' Empty_ writes no connector between this condition and the text before
                        ' it.
                        Select Case Cr.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Cr.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case Cr.Operation
                            ' For Contains the operation text and an opening parenthesis come
                            ' before the column, giving the form op(column, value).
                            Case EnumOperation.Contains : .Append(GetOperation(Cr.Operation)).Append("(")
                        End Select
                        Select Case Cr.ColName
                            Case EnumColumns.NoColumnName
                            Case Else : .Append(GetColumnName(Cr.ColName))
                        End Select
                        Select Case Cr.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation
                            ' NO_Operation writes no operator; every other operation's text comes
                            ' from GetOperation.
                            Case Else : .Append(GetOperation(Cr.Operation))
                        End Select
                        Select Case Cr.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter from AddFilterParameter, numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Select Case Cr.Operation
                                    Case EnumOperation.Contains : .Append(AddFilterParameter(PList, GetSearchQuery(Cr.KeyValue.ToString, Cr.ContainsType)))
                                    Case Else : .Append(AddFilterParameter(PList, Cr.KeyValue.ToString))
                                End Select
                            ' The text from GetSerialsStrFromList goes into the SQL as it is,
                            ' without a parameter.
                            Case EnumDataType.ListOfInteger : .Append(GetSerialsStrFromList(Cr.KeyValue))
                            ' An Int value is written as a literal after CType to Integer; a value
                            ' that cannot convert throws here, before any query runs.
                            Case EnumDataType.Int : .Append(CType(Cr.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If IsValid Then
                                    ' Inside this With the leading dot means the RangeInfo, so the
                                    ' builder is named explicitly. Example: with one parameter
                                    ' already in PList, the range becomes "@FilterValue1 And
                                    ' @FilterValue2".
                                    With CType(Cr.KeyValue, RangeInfo)
                                        FilterStr.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            ' Every other data type becomes a parameter carrying KeyValue, so
                            ' SqlClient picks the SQL type from KeyValue's .NET type.
                            Case Else : .Append(AddFilterParameter(PList, Cr.KeyValue))
                        End Select
                        Select Case Cr.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case Cr.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return FilterStr.ToString
    End Function

    Private Function AddFilterParameter(ByRef PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim Name As String = "@FilterValue" & PList.Count.ToString
        ' Nothing becomes DBNull.Value because a parameter whose value is Nothing counts as not
        ' supplied and makes SQL Server reject the command.
        PList.Add(New SqlParameter(Name, If(Value Is Nothing, CObj(DBNull.Value), Value)))
        Return Name
    End Function

    ''' <summary>
    ''' Turns free text into the search string for a Contains filter: words are joined by And or Or
    ''' according to ContainsType, and words inside double quotes are joined by near.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Res As New StringBuilder

        ' The text is split on spaces, dropping the empty words of repeated spaces, so "red  car"
        ' becomes "red And car". StripNoiseWords returns single-spaced text.
        Dim WordsArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        Dim i As Integer = 0
        Dim WithNear As Boolean = False
        With Res
            For i = 0 To WordsArr.Length - 1
                If i <> 0 Then
                    If WithNear Then
                        ' Inside a phrase, near is skipped on either side of a word that is only a
                        ' quote mark. Example: the words ", red and " give "red" with the quotes
                        ' attached and no spaces.
                        If Not WordsArr(i - 1) = """" And Not WordsArr(i) = """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                            ' Any other ContainsType adds nothing between words outside a phrase,
                            ' so those words are appended directly after one another.
                            Case Else
                        End Select
                    End If
                End If

                ' A word with an odd number of double quotes switches phrase mode on or off. For the input
                ' "red car" blue, written with the quotes, the result is "red near car" And blue,
                ' keeping the quotes around red and car.
                If (WordsArr(i).Length - WordsArr(i).Replace(Chr(34), "").Length) Mod 2 = 1 Then
                    ' The switch happens after this word's separator is chosen, so the word that
                    ' opens a phrase is joined by And or Or, and the word that closes it by near.
                    If WithNear Then WithNear = False Else WithNear = True '//Phrase
                End If
                Res.Append(WordsArr(i))
            Next
        End With

        Return Res.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from search text, ignoring
    ''' case, then collapses whitespace and trims. Example: "Where is the Red Car" becomes "Red
    ''' Car". Matching uses word boundaries, so a listed word inside a longer one, such as "is" in
    ''' "island", stays.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim NoiseFilter As String = "\s?\b(?:about|1|after|2|all|also|3" & _
            "|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$" & _
            "|because|been|before|being|between|both|but|by|came" & _
            "|can|come|could|did|do|does|each|else|for|from|get" & _
            "|got|has|had|he|have|her|here|him|himself|his|how" & _
            "|if|in|into|is|it|its|just|like|make|many|me|might" & _
            "|more|most|much|must|my|never|no|now|of|on|only|or" & _
            "|other|our|out|over|re|said|same|see|should|since|so" & _
            "|some|still|such|take|than|that|the|their|them|then" & _
            "|there|these|they|this|those|through|to|too|under|up" & _
            "|use|very|want|was|way|we|well|were|what|when|where" & _
            "|which|while|who|will|with|would|you|your" & _
            "|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z" & _
            ")\b\s?"

        ' Each match, with up to one whitespace character on each side, is replaced by a single
        ' space, so neighbouring words stay apart; the next step folds the runs of spaces this
        ' leaves.
        Dim locResult As String = Regex.Replace(s, NoiseFilter, " ", _
            RegexOptions.IgnoreCase)

        ' Removes extra whitespace from the cleaned string:
        locResult = Regex.Replace(locResult, "\s+", " ")

        ' Removes leading and trailing spaces and returns the results:
        Return locResult.Trim
    End Function

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' DataObj is dropped on the first call only, and the disposing argument is not read. The
        ' instance can still run queries after Dispose, and a getter then reloads the cache.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
