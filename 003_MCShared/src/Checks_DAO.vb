''' <summary>
''' This is data access for the Checks table. Each write either opens and disposes its own
''' connection or joins the caller's transaction through DBTrans.
''' </summary>
Public Class Checks_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' GetColumnName maps each member to its column name. NoColumnName maps to "" and is left out
    ''' of filter text.
    ''' </summary>
    Public Enum EnumColumns
        ''' <summary>
        ''' GetDataTable's paged fallback reads these names in declaration order through
        ''' System.Enum.GetNames. GetListDataObj's Select Case has a branch for each member except
        ''' NoColumnName.
        ''' </summary>
        Paydate
        Amount
        Person
        Bankname
        ''' <summary>
        ''' Serial is the key every single-row method uses. LoadItem and DeleteItem match on it,
        ''' SaveData treats 0 as a request to insert, and GetDataTable always excludes rows whose
        ''' Serial is 0.
        ''' </summary>
        Serial
        Status
        Rejected
        Checktype
        Remarks
        Manualno
        Safe
        Bank
        Closetext
        Closedate
        Coin
        Coinrate
        ''' <summary>
        ''' GetColumnName returns "" for this member. Placed in Cols, GroupBy or SortColumns it
        ''' would put an empty name into the SQL text, such as "[]" in an ORDER BY.
        ''' </summary>
        NoColumnName
    End Enum
    Public Enum EnumDeleteCheck
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' String fields start as "", so NULL columns read back as empty strings. Numeric fields read
    ''' back as 0.
    ''' </summary>
    Public Class checkInfo
        ''' <summary>
        ''' Paydate and Closedate are held as Integer, so whatever encoding the columns use passes
        ''' through unchanged. No date conversion happens anywhere in this class.
        ''' </summary>
        Public Paydate As Integer
        ''' <summary>
        ''' Amount and Coinrate are read with CDec, so a NULL column leaves them at 0 rather than at
        ''' any marker value.
        ''' </summary>
        Public Amount As Decimal
        Public Person As String = ""
        Public Bankname As String = ""
        ''' <summary>
        ''' Serial is also the cache key for DataObj. The property getters compare it with the
        ''' requested serial, so a checkInfo with Serial 0 matches only requests for serial 0.
        ''' </summary>
        Public Serial As Integer
        Public Status As Integer
        Public Rejected As Integer
        Public Checktype As Integer
        Public Remarks As String = ""
        Public Manualno As String = ""
        Public Safe As Integer
        Public Bank As Integer
        Public Closetext As String = ""
        Public Closedate As Integer
        Public Coin As Integer
        Public Coinrate As Decimal
    End Class
    ''' <summary>
    ''' One filter term for Getfilters. ContainsType matters only for Contains on Txt values.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Assigning Nothing to an enum field gives it its zero value. An instance from the
        ''' parameterless constructor therefore has every enum field at 0 until the caller sets it.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' KeyValue starts as a bare Object rather than Nothing. A criterion whose caller never
        ''' assigns it still carries a non-Nothing value, and Getfilters writes that value like any
        ''' other.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Unlike the fields above it has no initializer, but as an enum it still starts at its
        ''' zero value. Only the full constructor gives it the default And_.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        ''' <summary>
        ''' All fields keep their initial values here. Getfilters reads every field, so a criterion
        ''' built this way is used with whatever defaults the caller did not overwrite.
        ''' </summary>
        Public Sub New()
        End Sub
        ''' <summary>
        ''' Only the first four arguments are required. The connector defaults to And_, no brackets
        ''' are added, and a Contains search joins its words with And. Example: a Txt criterion on
        ''' Person produces " and Person", then the operator text, then a numbered parameter.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, _
                       ByVal DataType_ As EnumDataType, _
                       ByVal Value As Object, _
                       ByVal Operation_ As EnumOperation, _
                       Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One ORDER BY key, used by GetSortQuery and by the paged Row_number clause. Keys are applied
    ''' in list order, so the first SortColumn is the primary sort.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        ''' <summary>
        ''' IsDescending defaults to False, which writes the column with no direction, and SQL
        ''' Server then sorts ascending.
        ''' </summary>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' This is a cache of the last loaded row. Every property getter returns from it
    ''' when it holds the Serial passed, and loads that Serial otherwise.
    ''' </summary>
    Private DataObj As checkInfo = Nothing
    ''' <summary>
    ''' Every method below builds its connections from ConStr, which this class reads but never
    ''' sets. The constructor only forwards both arguments to SoftexDAO.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    ''' <summary>
    ''' This returns an empty checkInfo with Serial 0 when no row matches, and Nothing when an
    ''' exception occurs. With UpdateInternalObj set, either result replaces the cache.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As checkInfo
        ' ItemInfo starts with every field at its default. A missing row therefore yields the same
        ' shape as a found row whose columns are all NULL, except that Serial stays 0.
        Dim ItemInfo As New checkInfo
        Using sqlConnection1 As New SqlClient.SqlConnection(ConStr)
            ' Columns are looked up by name, so the column order that "select *" returns does not
            ' matter. Every name read below must exist in the table, though, or the lookup throws
            ' and the result becomes Nothing.
            Using cmd As New SqlClient.SqlCommand("select * from [Checks] where [" & _
              GetColumnName(EnumColumns.Serial) & "]=@Serial", sqlConnection1)
                ' Serial travels as a parameter here, unlike the property setters, which write it
                ' into the statement text as a literal.
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    sqlConnection1.Open()
                    Dim reader As SqlClient.SqlDataReader = cmd.ExecuteReader()
                    ' Only the first row is read. Serial itself is copied from the argument, not
                    ' read from the reader.
                    If reader.Read Then
                        ' Serial is set only when a row is found, so a result with Serial 0 means
                        ' no such row.
                        ItemInfo.Serial = Serial
                        ' Each column is tested for DBNull before conversion, so a NULL leaves the
                        ' field at its default of 0 or "" instead of making CInt, CDec or CStr
                        ' throw.
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Paydate))) Then _
                        ItemInfo.Paydate = CInt(reader(GetColumnName(EnumColumns.Paydate)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Amount))) Then _
                        ItemInfo.Amount = CDec(reader(GetColumnName(EnumColumns.Amount)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Person))) Then _
                        ItemInfo.Person = CStr(reader(GetColumnName(EnumColumns.Person)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Bankname))) Then _
                        ItemInfo.Bankname = CStr(reader(GetColumnName(EnumColumns.Bankname)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Status))) Then _
                        ItemInfo.Status = CInt(reader(GetColumnName(EnumColumns.Status)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Rejected))) Then _
                        ItemInfo.Rejected = CInt(reader(GetColumnName(EnumColumns.Rejected)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Checktype))) Then _
                        ItemInfo.Checktype = CInt(reader(GetColumnName(EnumColumns.Checktype)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Remarks))) Then _
                        ItemInfo.Remarks = CStr(reader(GetColumnName(EnumColumns.Remarks)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Manualno))) Then _
                        ItemInfo.Manualno = CStr(reader(GetColumnName(EnumColumns.Manualno)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Safe))) Then _
                        ItemInfo.Safe = CInt(reader(GetColumnName(EnumColumns.Safe)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Bank))) Then _
                        ItemInfo.Bank = CInt(reader(GetColumnName(EnumColumns.Bank)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Closetext))) Then _
                        ItemInfo.Closetext = CStr(reader(GetColumnName(EnumColumns.Closetext)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Closedate))) Then _
                        ItemInfo.Closedate = CInt(reader(GetColumnName(EnumColumns.Closedate)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Coin))) Then _
                        ItemInfo.Coin = CInt(reader(GetColumnName(EnumColumns.Coin)))
                        If Not IsDBNull(reader(GetColumnName(EnumColumns.Coinrate))) Then _
                        ItemInfo.Coinrate = CDec(reader(GetColumnName(EnumColumns.Coinrate)))
                    End If
                    ' The reader is not in a Using block, so it is closed here. On an exception
                    ' the connection's Using releases it.
                    reader.Close()
                    reader = Nothing
                    sqlConnection1.Close()
                Catch ex As Exception
                    ' Any failure, from opening the connection to converting one column, is
                    ' logged. The whole result becomes Nothing, and fields already read are
                    ' discarded.
                    LogError(ex, " :: Checks.LoadItem")
                    ItemInfo = Nothing
                End Try
            End Using
        End Using
        ' Because either result replaces the cache, a failed load empties it, and a lookup for a
        ' missing serial caches an object with Serial 0. Example: LoadItem(999) with no such row
        ' leaves DataObj.Serial at 0, so a later getter for serial 0 returns defaults from the
        ' cache without running a query.
        If UpdateInternalObj Then
            DataObj = ItemInfo
        End If
        ' With UpdateInternalObj False, the returned object is independent of the cache. The
        ' property getters keep using whatever DataObj held before.
        Return ItemInfo
    End Function
    ''' <summary>
    ''' Serial 0 inserts a new row. Any other value updates all fifteen columns of that row. Inside
    ''' a caller's transaction, failures are reported through the result, not thrown, so the caller
    ''' must check it before committing.
    ''' </summary>
    Public Function SaveData( _
                            ByVal Serial As Integer, _
                            ByVal Paydate As Integer, _
                            ByVal Amount As Decimal, _
                            ByVal Person As String, _
                            ByVal Bankname As String, _
                            ByVal Status As Integer, _
                            ByVal Rejected As Integer, _
                            ByVal Checktype As Integer, _
                            ByVal Remarks As String, _
                            ByVal Manualno As String, _
                            ByVal Safe As Integer, _
                            ByVal Bank As Integer, _
                            ByVal Closetext As String, _
                            ByVal Closedate As Integer, _
                            ByVal Coin As Integer, _
                            ByVal Coinrate As Decimal, _
                            Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing _
                               ) As SaveResult
        ' The outcome is set by one Finish call in the Try, or by one in a Catch, depending on
        ' which path the statement takes.
        Dim Result As New SaveResult
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim IsWithinTrans As Boolean = False
        ' The transaction argument decides ownership. Without one, a fresh connection is created
        ' and later opened, closed and disposed here. With one, its connection is borrowed, must
        ' already be open, and is left open for the caller.
        If IsNothing(DBTrans) Then
            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            IsWithinTrans = True
        End If
        Dim sb As New Text.StringBuilder
        ' Nothing for an Integer is 0, so this test means Serial = 0.
        If Serial = Nothing Then
            ' The column list leaves out Serial, so the server assigns it. "set
            ' @newcode=@@identity" then copies the last identity value generated on this
            ' connection into the output parameter declared below.
            sb.Append("Insert Into Checks ([").Append(GetColumnName(EnumColumns.Paydate)).Append("],[").Append(GetColumnName(EnumColumns.Amount)).Append("],[").Append(GetColumnName(EnumColumns.Person)).Append("],[").Append(GetColumnName(EnumColumns.Bankname)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Rejected)).Append("],[").Append(GetColumnName(EnumColumns.Checktype)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Manualno)).Append("],[").Append(GetColumnName(EnumColumns.Safe)).Append("],[").Append(GetColumnName(EnumColumns.Bank)).Append("],[").Append(GetColumnName(EnumColumns.Closetext)).Append("],[").Append(GetColumnName(EnumColumns.Closedate)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]) Values (@Paydate,@Amount,@Person,@Bankname,@Status,@Rejected,@Checktype,@Remarks,@Manualno,@Safe,@Bank,@Closetext,@Closedate,@Coin,@Coinrate) set @newcode=@@identity")
        Else
            ' All fifteen columns are overwritten. A caller changing one field must pass the
            ' current values of all the others, for example taken from LoadItem, or they are
            ' replaced by whatever arguments were given.
            sb.Append("UPDATE Checks SET [").Append(GetColumnName(EnumColumns.Paydate)).Append("]= @Paydate,[").Append(GetColumnName(EnumColumns.Amount)).Append("]= @Amount,[").Append(GetColumnName(EnumColumns.Person)).Append("]= @Person,[").Append(GetColumnName(EnumColumns.Bankname)).Append("]= @Bankname,[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status,[").Append(GetColumnName(EnumColumns.Rejected)).Append("]= @Rejected,[").Append(GetColumnName(EnumColumns.Checktype)).Append("]= @Checktype,[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,[").Append(GetColumnName(EnumColumns.Manualno)).Append("]= @Manualno,[").Append(GetColumnName(EnumColumns.Safe)).Append("]= @Safe,[").Append(GetColumnName(EnumColumns.Bank)).Append("]= @Bank,[").Append(GetColumnName(EnumColumns.Closetext)).Append("]= @Closetext,[").Append(GetColumnName(EnumColumns.Closedate)).Append("]= @Closedate,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate where Serial=@Serial")
        End If
        ' The Using disposes only the command. The connection's lifetime is handled in the Finally
        ' below.
        Using cmd As New SqlClient.SqlCommand(sb.ToString, cn)
            sb = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                ' The insert text does not reference @Serial. One parameter set serves both
                ' statements.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Paydate), Paydate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount), Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Person), Person)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bankname), Bankname)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Rejected), Rejected)
                .AddWithValue("@" & GetColumnName(EnumColumns.Checktype), Checktype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Manualno), Manualno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safe), Safe)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bank), Bank)
                .AddWithValue("@" & GetColumnName(EnumColumns.Closetext), Closetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Closedate), Closedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                ' This parameter is declared for both statements but read only after an insert.
                ' Its type is fixed as Int, so the identity must fit in a 32-bit integer.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' SqlClient requires the command to carry the pending transaction of its connection.
            If IsWithinTrans Then cmd.Transaction = DBTrans
            Try
                ' Only an owned connection is opened here. A borrowed one is already open, because
                ' a transaction can be begun only on an open connection.
                If Not IsWithinTrans Then cn.Open()
                cmd.ExecuteNonQuery()
                ' Only an insert reads @newcode. An update returns the Serial it was given.
                If Serial = Nothing Then Serial = CInt(cmd.Parameters("@newcode").Value)
                If Not IsWithinTrans Then cn.Close()
                ' The affected-row count is not checked. An update of a serial that no longer
                ' exists still finishes as Success and returns that serial.
                Result.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch sqlEx As SqlClient.SqlException
                LogError(sqlEx, " ::Checks.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, which is reported as
                ' SavedBefore with no serial.
                If sqlEx.Number = 2601 Then
                    Result.Finish(Nothing, SoftexDAO.Result.SavedBefore, "")
                Else
                    ' Any other SQL error, including a failed Open of an owned connection, is
                    ' reported as Error_ with no serial.
                    Result.Finish(Nothing, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                ' Non-SQL exceptions also become Error_. One example is an InvalidCastException
                ' when @newcode comes back as DBNull and CInt cannot convert it.
                LogError(ex, " ::Checks.SaveData")
                Result.Finish(Nothing, SoftexDAO.Result.Error_, "")
            Finally
                ' The connection is disposed only when it was opened here. A caller's transaction
                ' connection stays open.
                If Not IsWithinTrans Then cn.Dispose()
            End Try
        End Using
        Return Result
    End Function
    ''' <summary>
    ''' This returns Success whenever the statement runs, even if no row matched. Inside a caller's
    ''' transaction a failure is logged and rethrown as a bare Exception so the caller rolls back.
    ''' The details are kept only in the log.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteCheck
        ' Nothing for this enum is 0, which is Error_. The result therefore stays Error_ unless
        ' the statement completes.
        Dim Result As EnumDeleteCheck = Nothing
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim IsWithinTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            IsWithinTrans = True
        End If
        ' The statement names the Serial column directly rather than through GetColumnName. It
        ' removes every row carrying that serial value and touches no other table.
        Using cmd As New SqlClient.SqlCommand("DELETE FROM Checks WHERE Serial=@Serial", cn)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IsWithinTrans Then
                    ' Inside a transaction the command must carry that transaction to run on the
                    ' borrowed connection. That connection is used as handed over and is not
                    ' opened here.
                    cmd.Transaction = DBTrans
                Else
                    cn.Open()
                End If
                ' A serial with no row deletes nothing and raises no error. Deleting the same
                ' serial twice succeeds both times.
                cmd.ExecuteNonQuery()
                If Not IsWithinTrans Then cn.Close()
                Result = EnumDeleteCheck.Success
            Catch ex As Exception
                LogError(ex, " ::Checks.DeleteItem")
                ' The Finally still runs on the way out but disposes nothing, because the
                ' connection belongs to the caller's transaction. No value is returned on this
                ' path.
                If IsWithinTrans Then Throw New Exception
                ' This line is reached only outside a transaction, where the failure is returned
                ' instead of thrown.
                Result = EnumDeleteCheck.Error_
            Finally
                ' Dispose runs whether Open or the delete succeeded or not, so an owned connection
                ' never outlives the call.
                If Not IsWithinTrans Then cn.Dispose()
            End Try
        End Using
        Return Result
    End Function
    ''' <summary>
    ''' This deletes the listed serials all-or-nothing. Without DBTrans it opens a connection and
    ''' its own transaction. Because DBTrans is ByRef, a caller that passed Nothing holds that
    ''' transaction during the call; it is set back to Nothing once committed or rolled back. An
    ''' empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Result stays False unless every delete and the commit succeed.
        Dim Result As Boolean = False
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim IsWithinTrans As Boolean = False
        If IsNothing(DBTrans) Then
            ' With no transaction, the connection is created here and a transaction is begun on it
            ' below. This method then owns both and must end them on every path.
            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            IsWithinTrans = True
        End If
        Try
            If Not IsWithinTrans Then
                ' Open must come before BeginTransaction, because a transaction can start only on
                ' an open connection.
                cn.Open()
                ' From here DeleteItem receives a non-Nothing transaction, so it treats itself as
                ' joined and throws on failure instead of returning Error_.
                DBTrans = cn.BeginTransaction
            End If
            ' Serials are deleted in list order over one connection. A duplicate serial is
            ' harmless, because its second delete matches no row and still succeeds. A Serials
            ' list of Nothing makes this loop throw, which lands in the Catch like any other
            ' failure.
            For Each Serial As Integer In Serials
                ' Inside a transaction DeleteItem either returns Success or throws, so every
                ' failed delete reaches the Catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteCheck.Success Then
                    Throw New Exception
                End If
            Next
            If Not IsWithinTrans Then
                ' Commit happens only after the whole list, so one failed delete undoes all the
                ' earlier ones in this call.
                DBTrans.Commit()
                DBTrans = Nothing
                cn.Close()
            End If
            Result = True
        Catch ex As Exception
            LogError(ex, " ::Checks.DeleteSomeItems")
            Result = False
            If IsWithinTrans Then
                ' For a joined transaction nothing is rolled back here. The bare exception leaves
                ' that to the caller, who owns the transaction and its connection.
                Throw New Exception
            Else
                ' DBTrans is still Nothing when Open failed before BeginTransaction, so there is
                ' nothing to roll back.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                ' Disposing the owned connection also covers the case where Open itself failed and
                ' no transaction was begun.
                cn.Dispose()
            End If
        End Try
        Return Result
    End Function
    ''' <summary>
    ''' This selects the serials that match Filters, reading only the Serial column, then deletes
    ''' them through the list overload. Inside a transaction the query runs in that same
    ''' transaction. When no rows match, the result is True.
    ''' </summary>
    Public Function DeleteSomeItems( _
                                ByVal Filters As List(Of Criteria), _
                                Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing _
                                 ) As Boolean
        ' Result stays False unless the list overload reports success.
        Dim Result As Boolean = False
        Dim ColList As New List(Of EnumColumns)
        ' Only Serial is selected, because the deletion needs nothing else.
        ColList.Add(EnumColumns.Serial)
        Dim SerialsList As New List(Of Integer)
        ' No TOP, sort, paging, random order or grouping is requested, so every matching row comes
        ' back. With Filters Nothing or empty, Getfilters adds no condition, and every row whose
        ' Serial is not 0 is selected and then deleted.
        Dim ds As DataSet = GetDataTable(ColList, Filters, Nothing, Nothing, Nothing, False, Nothing, DBTrans)
        ' No tables means GetDataTable failed outside a transaction and returned an empty dataset.
        ' Inside a transaction it throws instead, so this early False happens only without
        ' DBTrans.
        If ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In ds.Tables(0).Rows
            ' Each value is read by the Serial column name. GetDataTable renames only tables, so
            ' the column keeps its name.
            SerialsList.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next
        ' DBTrans is passed on ByRef. When it is Nothing, the list overload opens a second
        ' connection with its own transaction, separate from the connection the query used.
        If DeleteSomeItems(SerialsList, DBTrans) Then
            Result = True
        End If
        Return Result
    End Function
    ''' <summary>
    ''' This builds and runs one select. Plain mode supports optional TOP and ORDER BY. Paged mode
    ''' wraps the query in a CTE numbered by Row_number. Tables are renamed d0, d1 and so on.
    ''' </summary>
    Public Function GetDataTable( _
                                ByVal Cols As List(Of EnumColumns), _
                                ByVal Filters As List(Of Criteria), _
                        Optional ByVal RowNumber As RangeInfo = Nothing, _
                        Optional ByVal ResultsCount As Integer = Nothing, _
                              Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                              Optional ByVal RandomResults As Boolean = False, _
                              Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                              Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing _
                                  ) As DataSet
        ' The whole statement is built as text. Only filter values travel as parameters, which
        ' Getfilters collects in PList.
        Dim sqlQuery As New Text.StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        ' Paging applies only when RowNumber is given and enabled.
        Dim UseRowNumberCol As Boolean = False
        ' A RowNumber of Nothing, or one that is disabled, selects plain mode, and its range is
        ' then ignored.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then UseRowNumberCol = True
        End If
        ' The text is built before the Try further down. An exception raised here, such as from
        ' Cols(0) or a range conversion, reaches the caller even without a transaction.
        With sqlQuery
            If UseRowNumberCol Then
                ' In paged mode TOP is not placed inside the CTE. The numbering covers every
                ' matching row, and TOP limits only the outer select.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' A ResultsCount of 0, which is the default, means no TOP limit.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Cols must hold at least one column. With none, plain mode's Remove below cuts the
            ' space after "select" instead of a comma, and paged mode may reach Cols(0) on an
            ' empty list.
            For Each Col As EnumColumns In Cols
                ' Each column is followed by a comma. In paged mode Row_number follows it;
                ' otherwise the comma is removed below.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If UseRowNumberCol Then
                ' Row_number requires an ORDER BY of its own, which is why the code below always
                ' supplies a key for it.
                .Append("Row_number() over ( order by ")
                Dim SortColusmnFound As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery's text begins with " order by ", so cutting that many
                        ' characters leaves only the key list. Example: Amount descending gives
                        ' "[Amount] desc". RandomResults adds ",newid()" only when sort columns
                        ' exist, because GetSortQuery is not called otherwise in paged mode.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else : SortColusmnFound = False
                    End If
                Else : SortColusmnFound = False
                End If
                ' EnumColumns contains Serial, so the paged numbering falls back to serial order.
                ' Cols(0) is used only when a group by leaves serial out.
                If SortColusmnFound = False Then
                    ' The enum names are scanned for one that reads "serial" in lower case. The
                    ' scan depends on EnumColumns, not on Cols, so the fallback is serial even
                    ' when Serial is not among the selected columns.
                    Dim ColsNameArr() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To ColsNameArr.Length - 1
                        ' A GROUP BY that leaves out Serial rules Serial out as the fallback,
                        ' because the numbering's ORDER BY may use only grouped columns.
                        If ColsNameArr(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial") : SortColusmnFound = True : Exit For
                        End If
                    Next
                    ' As a last resort, the first selected column orders the numbering. Example:
                    ' GroupBy {Bank} with Cols {Bank} gives "Row_number() over ( order by Bank)".
                    If SortColusmnFound = False Then .Append(GetColumnName(Cols(0)))
                End If
                ' The alias RowNumber is what the outer select filters and orders on.
                .Append(") as 'RowNumber'")
            Else
                ' In plain mode the trailing comma after the last column is removed. Example: Cols
                ' {Serial, Amount} gives "select Serial,Amount".
                .Remove(.Length - 1, 1)
            End If
            ' "Serial<>0" is always the first condition, so every filter term can begin with its
            ' own " and " or " or " connector.
            .Append(" From [checks] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters returns terms that each start with their own connector. They follow
            ' "Serial<>0 ", and their parameters are added to PList.
            .Append(Getfilters(Filters, PList))
            ' Under SQL Server rules, every selected column must then be grouped or aggregated.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    ' GROUP BY follows the WHERE clause and precedes any ORDER BY, as SQL
                    ' requires. In paged mode it sits inside the CTE body.
                    .Append(" Group by ")
                    For Each Col As EnumColumns In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If UseRowNumberCol = False Then
                ' With no sort columns and RandomResults off, GetSortQuery returns "". The row
                ' order is then left to the server.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' The parenthesis closes the CTE body that began with "with tbl as (".
                .Append(")select ")
                ' The text so far is the whole "with tbl as (...)select " prefix. It is saved here
                ' so the second statement can repeat it, because a common table expression is
                ' visible only to the one statement that follows it.
                Dim selectAllCount As String = .ToString
                If ResultsCount > 0 Then
                    ' TOP further caps the rows of the requested page.
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' This branch runs only in paged mode, where Enable was already found True, so the
                ' range is always applied.
                If RowNumber.Enable Then
                    ' BETWEEN includes both ends. Example: FromValue 21 and ToValue 40 return rows
                    ' 21 to 40.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                ' Ordering by RowNumber returns the page in the order that the numbering defined.
                .Append(" order by RowNumber")
                ' The count runs over tbl without the RowNumber range, so RowsCount is the total
                ' number of matching rows, not the page size. Example: Cols {Serial, Amount},
                ' range 1 to 20 and no sort give "with tbl as (select Serial,Amount,Row_number()
                ' over ( order by serial) as 'RowNumber' From [checks] where Serial<>0 )select  *
                ' from tbl where RowNumber between 1 and 20;with tbl as (...)select  count(*) as
                ' RowsCount from tbl".
                .Append(";").Append(selectAllCount).Append(" count(*) as RowsCount from tbl")
                selectAllCount = Nothing
            End If
        End With
        ' The dataset name "D" is fixed. Callers find their data through the table names d0 and d1
        ' set below.
        Dim ds As New DataSet("D")
        Dim cn As SqlClient.SqlConnection = Nothing
        ' Without a transaction, Fill opens and closes the connection itself.
        If IsNothing(DBTrans) Then
            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
        End If
        Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
            sqlQuery = Nothing
            ' The parameters built by Getfilters are attached here. A SqlParameter can belong to
            ' only one collection, and PList is a new list on each call, so none is shared between
            ' commands.
            If PList.Count > 0 Then
                For Each par As SqlClient.SqlParameter In PList
                    cmd.Parameters.Add(par)
                Next
                PList.Clear()
            End If
            PList = Nothing
            ' A command on a connection with a pending transaction must carry that transaction.
            ' The query then also sees the caller's uncommitted changes.
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            ' The adapter opens and closes a closed connection by itself, and leaves an already
            ' open, borrowed connection open.
            Using dbadapter As New SqlClient.SqlDataAdapter(cmd)
                Try
                    ' Fill makes one table per result set. Paged mode therefore returns two
                    ' tables: rows in d0 and the single RowsCount value in d1.
                    dbadapter.Fill(ds)
                    For I As Integer = 0 To ds.Tables.Count - 1
                        ' Renaming replaces the adapter's default names, Table and Table1, with d0
                        ' and d1.
                        ds.Tables(I).TableName = "d" & CStr(I)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Checks.GetDataTable")
                    ' Outside a transaction an error returns the dataset, which may have no
                    ' tables. Inside a transaction it is rethrown with the full text.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return ds
    End Function
    ''' <summary>
    ''' This writes the pending changes of a DataTable in one transaction, either its own or the
    ''' caller's. Added rows are inserted, Modified rows are updated by PrimaryColumn, and Deleted
    ''' rows are removed through DeleteItem. Unchanged and Detached rows are skipped. PrimaryColumn
    ''' must not also appear in Columns, or the update adds its parameter twice.
    ''' </summary>
    Public Function UpdateDataTable( _
                    ByRef Tablex As DataTable, _
                    ByVal Columns As List(Of EnumColumns), _
                    ByVal PrimaryColumn As EnumColumns, _
                    Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' The insert, update and values texts are built once from Columns and reused for every
        ' row.
        Dim InsertSql As New Text.StringBuilder("Insert Into Checks (")
        ' Retval is False until all rows and the commit succeed.
        Dim Retval As Boolean
        Dim UpdateSql As New Text.StringBuilder("Update Checks set ")
        Dim ValuesSql As New Text.StringBuilder
        ' Example: Columns {Amount, Person} with PrimaryColumn Serial build "Insert Into Checks
        ' ([Amount],[Person]) values (@Amount,@Person); set @newcode=@@identity" and "Update
        ' Checks set Amount=@Amount,Person=@Person where Serial=@Serial". Columns must not be
        ' empty, or the Remove calls cut "(" and the space after "set" instead of commas.
        For Each Col As EnumColumns In Columns
            InsertSql.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' Commas are written before each value after the first, so ValuesSql needs no
            ' trailing-comma removal.
            If ValuesSql.Length <> 0 Then ValuesSql.Append(",")
            ValuesSql.Append("@").Append(GetColumnName(Col))
            UpdateSql.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertSql.Remove(InsertSql.Length - 1, 1)
        InsertSql.Append(") values (").Append(ValuesSql.ToString).Append("); set @newcode=@@identity")
        ValuesSql = Nothing
        UpdateSql.Remove(UpdateSql.Length - 1, 1)
        ' The WHERE clause compares PrimaryColumn with a parameter of the same name. That
        ' parameter is added only when a row is updated.
        UpdateSql.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim cn As SqlClient.SqlConnection = Nothing
        Dim IsWithinTrans As Boolean = False
        If IsNothing(DBTrans) Then
            cn = New SqlClient.SqlConnection(ConStr)
        Else
            cn = DBTrans.Connection
            IsWithinTrans = True
        End If
        ' The command text stays empty until the loop sets it for each row.
        Using cmd As New SqlClient.SqlCommand("", cn)
            Try
                If Not IsWithinTrans Then
                    cn.Open()
                    ' The transaction begun here is written to the caller's ByRef variable and
                    ' cleared after commit or rollback, the same way as in DeleteSomeItems.
                    DBTrans = cn.BeginTransaction
                End If
                ' The command is always bound to a transaction, because this method always runs
                ' inside one.
                cmd.Transaction = DBTrans
                ' Rows still includes rows marked Deleted, because a DataTable keeps them until
                ' AcceptChanges. That is why the Deleted case below can see them.
                For Each row As DataRow In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then
                                cmd.CommandText = InsertSql.ToString
                            Else
                                cmd.CommandText = UpdateSql.ToString
                            End If
                            With cmd.Parameters
                                ' The command object is reused for every row, so the previous
                                ' row's parameters are cleared first.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Values come from each row's current version by column name,
                                    ' so every listed column must exist in the table. DBNull
                                    ' values are sent as SQL NULL.
                                    .AddWithValue("@" & GetColumnName(Col), row(GetColumnName(Col)))
                                Next
                                If row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key value is the row's current PrimaryColumn value. A
                                    ' row whose key itself was edited is therefore matched by its
                                    ' new value.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            ' The affected-row count is not checked. A Modified row whose key
                            ' matches no row changes nothing and raises no error.
                            cmd.ExecuteNonQuery()
                            If row.RowState = DataRowState.Added Then
                                ' The new identity is written into the Serial column whatever
                                ' PrimaryColumn is. AcceptChanges is not called here, so rows keep
                                ' their Added or Modified state. A second call without
                                ' AcceptChanges repeats the inserts.
                                row(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes
                            ' from the Original version, whatever PrimaryColumn is. DeleteItem throws
                            ' inside a transaction, which sends a failure to the rollback below.
                            DeleteItem(CInt(row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not IsWithinTrans Then
                    ' Commit happens only after every row, so any failure undoes all the inserts,
                    ' updates and deletes of this call.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    cn.Close()
                End If
                Retval = True
            Catch ex As Exception
                LogError(ex, " ::Checks.UpdateDataTable")
                Retval = False
                If IsWithinTrans Then
                    ' The bare exception leaves rollback to the caller, whose transaction already
                    ' holds this call's earlier row changes.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    ' Disposing the owned connection after rollback ends its use. The caller's
                    ' DBTrans variable is already Nothing at this point.
                    cn.Dispose()
                End If
            End Try
        End Using
        Return Retval
    End Function
    ''' <summary>
    ''' This maps the first result table to objects, filling only the requested Cols. It always runs
    ''' outside transactions with RandomResults off. Returns an empty list for no rows and Nothing
    ''' on error. In paged mode the count table is ignored.
    ''' </summary>
    Public Function GetListDataObj( _
                                ByVal Cols As List(Of EnumColumns), _
                                ByVal Filters As List(Of Criteria), _
                        Optional ByVal RowNumber As RangeInfo = Nothing, _
                        Optional ByVal ResultsCount As Integer = Nothing, _
                    Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                    Optional ByVal GroupBy As List(Of EnumColumns) = Nothing _
                                   ) As List(Of checkInfo)
        ' An empty query result leaves this list empty, not Nothing.
        Dim ObjList As New List(Of checkInfo)
        Try
            ' If GetDataTable fails and returns a dataset with no tables, Tables(0) throws here,
            ' and the Catch turns the result into Nothing.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim Obj As New checkInfo
                ' Columns not in Cols keep their defaults, 0 or "".
                For Each Col As EnumColumns In Cols
                    ' Each requested column is read by its name. NoColumnName has no case here and
                    ' is skipped.
                    Select Case Col
                        Case EnumColumns.Paydate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Paydate = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Amount
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Amount = CDec(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Person
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Person = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Bankname
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Bankname = CStr(Row(GetColumnName(Col)))
                            End If
                        ' Serial is filled only when it is requested. Objects from a query without
                        ' Serial all have Serial 0 and cannot be told apart by key.
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Serial = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Status = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Rejected
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Rejected = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Checktype
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Checktype = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Remarks = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Manualno
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Manualno = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Safe
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Safe = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Bank
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Bank = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Closetext
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Closetext = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Closedate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Closedate = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Coin
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Coin = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Coinrate = CDec(Row(GetColumnName(Col)))
                            End If
                    End Select
                Next
                ObjList.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Checks.GetListDataObj")
            ' Objects mapped before the failure are discarded together with the list.
            ObjList = Nothing
        End Try
        Return ObjList
    End Function
    ''' <summary>
    ''' This builds a checkInfo in memory only. It neither touches the database nor the cache.
    ''' </summary>
    Public Function GetObject( _
          ByVal Paydate As Integer, _
          ByVal Amount As Decimal, _
          ByVal Person As String, _
          ByVal Bankname As String, _
          ByVal Serial As Integer, _
          ByVal Status As Integer, _
          ByVal Rejected As Integer, _
          ByVal Checktype As Integer, _
          ByVal Remarks As String, _
          ByVal Manualno As String, _
          ByVal Safe As Integer, _
          ByVal Bank As Integer, _
          ByVal Closetext As String, _
          ByVal Closedate As Integer, _
          ByVal Coin As Integer, _
          ByVal Coinrate As Decimal _
          ) As checkInfo
        ' The arguments are copied as given, with no checks. Serial is the fifth argument here but
        ' the first in SaveData, so argument order matters when moving values between them.
        Dim ObjChecks As New checkInfo
        With ObjChecks
            .Paydate = Paydate
            .Amount = Amount
            .Person = Person
            .Bankname = Bankname
            .Serial = Serial
            .Status = Status
            .Rejected = Rejected
            .Checktype = Checktype
            .Remarks = Remarks
            .Manualno = Manualno
            .Safe = Safe
            .Bank = Bank
            .Closetext = Closetext
            .Closedate = Closedate
            .Coin = Coin
            .Coinrate = Coinrate
        End With
        Return ObjChecks
    End Function
    ''' <summary>
    ''' This is the default property, so an indexer call on the DAO with a serial reads or writes
    ''' Paydate. All the column properties follow the same pattern. Get reads the cache, or calls
    ''' LoadItem, which also fills the cache. Set writes one column when UpdateDB is true and writes
    ''' the cache, if it holds Serial, when UpdateInternalObj is true.
    ''' </summary>
    Default Public Property Paydate( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' A cache hit needs a non-Nothing DataObj with the same Serial. No query runs, so the
            ' value can be older than the row if the database changed after the last load.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Paydate
            Else
                ' LoadItem runs with its default of True and replaces the cache, so later getters
                ' for this serial are served from memory. Its result, which can be Nothing or an
                ' object with Serial 0, goes through CheckLoaded before the field is read.
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Paydate
            End If
        End Get
        Set(ByVal Value As Integer)
            ' With UpdateDB False no statement runs, so the setter can change the cache alone.
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Paydate)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Serial goes into the text as an integer literal. Only the new value travels as a
                ' parameter.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                ' This DBTrans is ByVal, unlike the ByRef parameter of the methods. A setter never
                ' starts or ends a transaction; it only joins one it is given.
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        ' The affected-row count is not checked. Setting a column on a serial with
                        ' no row changes nothing and raises no error.
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown before it is logged,
                        ' and before the cache update below runs. Outside a transaction the error
                        ' is logged and then rethrown, so the cache is not updated.
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Paydate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        ' An owned connection is disposed even when the statement threw, before
                        ' the exception leaves the setter.
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cache that already holds this Serial takes the value. Otherwise the cache
                ' is left alone, and the next getter loads the row from the database.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Paydate = Value
            End If
        End Set
    End Property
    Public Property Amount( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Decimal
        Get
            ' The cache test matches Paydate's. On a hit, the Decimal returned is the value last
            ' loaded or set through this class.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Amount
            Else
                ' For a missing serial, LoadItem's empty object has Amount 0. What reaches the
                ' Return depends on CheckLoaded.
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Amount
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Amount)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 12 the text is "Update Checks set [Amount]=@Amount where
                ' Serial=12".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    ' AddWithValue takes the precision and scale of the decimal parameter from the
                    ' Value it is given.
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        ' Both branches rethrow with the original error as InnerException. Unlike
                        ' DeleteItem, the setters pass the SQL error on to the caller.
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Amount")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Amount = Value
            End If
        End Set
    End Property
    Public Property Person( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As String
        Get
            ' NULL columns are cached as "", so a caller cannot tell an empty Person from a NULL
            ' one through this getter.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Person
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Person
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Person)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Only the new value is a parameter. The column name comes from GetColumnName and
                ' is bracketed in the text.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    ' A Value of Nothing gives a parameter that SqlClient does not send. The
                    ' update then fails and the setter throws, while "" writes an empty string.
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Person")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Person = Value
            End If
        End Set
    End Property
    Public Property Bankname( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As String
        Get
            ' On a cache hit, Bankname comes from memory even when the row was changed elsewhere
            ' after it was loaded.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bankname
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Bankname
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Bankname)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 3 the text is "Update Checks set [Bankname]=@Bankname where
                ' Serial=3".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        ' Outside a transaction the log entry carries the tag "
                        ' ::Checks.Bankname", which identifies this setter.
                        LogError(ex, " ::Checks.Bankname")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bankname = Value
            End If
        End Set
    End Property
    Public Property Status( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' Integer columns read as 0 on a miss that LoadItem resolves to its empty object.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Status
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 7 the text is "Update Checks set [Status]=@Status where
                ' Serial=7", with @Status sent as an int parameter.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            ' With UpdateDB True and UpdateInternalObj False, the row changes but a cache holding
            ' this serial keeps the old Status. The next getter returns that old value until
            ' LoadItem runs again.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
            End If
        End Set
    End Property
    Public Property Rejected( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' The cache test is the same for every column property, so one LoadItem serves reads
            ' of all fifteen columns of one serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Rejected
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Rejected
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Rejected)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' The serial is written with StringBuilder.Append of an Integer, so the text holds
                ' its decimal digits, such as "where Serial=-5" for a negative value.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Rejected")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            ' With UpdateDB False and a cache that holds another serial, the setter does nothing
            ' at all: no statement runs and no cached value changes.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Rejected = Value
            End If
        End Set
    End Property
    Public Property Checktype( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' Reading Checktype for a second serial replaces the cache. A following read for the
            ' first serial therefore queries again.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Checktype
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Checktype
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Checktype)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 40 the text is "Update Checks set [Checktype]=@Checktype
                ' where Serial=40".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Checktype")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only the Checktype field of the cache changes. Other cached fields keep their
                ' values.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Checktype = Value
            End If
        End Set
    End Property
    Public Property Remarks( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As String
        Get
            ' As with Person, NULL and "" read back the same through this getter.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Remarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' The Remarks text never enters the statement text. Only the parameter carries it,
                ' so quotes in the value need no escaping.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    ' String values are sent as nvarchar with a length taken from the value. A
                    ' Value of Nothing makes the statement fail.
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
            End If
        End Set
    End Property
    Public Property Manualno( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As String
        Get
            ' A miss calls LoadItem, which reads the whole row, even though only Manualno is
            ' returned.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Manualno
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Manualno
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Manualno)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 9 the text is "Update Checks set [Manualno]=@Manualno where
                ' Serial=9".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Manualno")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' When the cache holds another serial, the new value reaches only the database. A
                ' later getter for this serial loads it from there.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Manualno = Value
            End If
        End Set
    End Property
    Public Property Safe( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' On a hit no connection is opened. Only a miss touches the database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Safe
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Safe
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Safe)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 21 the text is "Update Checks set [Safe]=@Safe where
                ' Serial=21".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the rethrow ends the setter before
                        ' logging, so the caller decides whether to roll back.
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Safe")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safe = Value
            End If
        End Set
    End Property
    Public Property Bank( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' As with every getter, a serial of 0 can hit a cache left by a failed lookup,
            ' returning its default Bank of 0.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bank
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Bank
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Bank)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 5 the text is "Update Checks set [Bank]=@Bank where
                ' Serial=5". Bank and Bankname are separate columns with separate setters.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Bank")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bank = Value
            End If
        End Set
    End Property
    Public Property Closetext( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As String
        Get
            ' NULL and "" read back the same through this getter.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Closetext
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Closetext
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Closetext)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 2 the text is "Update Checks set [Closetext]=@Closetext
                ' where Serial=2". Changing Closetext does not touch Closedate.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    ' A Value of Nothing gives a parameter that SqlClient does not send, so the
                    ' update fails and the setter throws.
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Closetext")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Closetext = Value
            End If
        End Set
    End Property
    Public Property Closedate( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' Closedate is an Integer like Paydate and is returned exactly as stored, with no date
            ' conversion.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Closedate
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Closedate
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Closedate)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 15 the text is "Update Checks set [Closedate]=@Closedate
                ' where Serial=15".
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Closedate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Closedate = Value
            End If
        End Set
    End Property
    Public Property Coin( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Integer
        Get
            ' On a miss the row is loaded, and Coin is 0 if the column is NULL.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Coin
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Coin)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 30 the text is "Update Checks set [Coin]=@Coin where
                ' Serial=30". Coin and Coinrate are written by separate statements.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Coin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = Value
            End If
        End Set
    End Property
    Public Property Coinrate( _
        ByVal Serial As Integer, _
        Optional ByVal UpdateDB As Boolean = True, _
        Optional ByVal UpdateInternalObj As Boolean = True, _
        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing _
        ) As Decimal
        Get
            ' On a miss the row is loaded, and Coinrate is 0 if the column is NULL.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            Else
                Dim obj As checkInfo = CheckLoaded(LoadItem(Serial), Serial)
                Return obj.Coinrate
            End If
        End Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Coinrate)
                Dim sqlQuery As New Text.StringBuilder("Update Checks set ")
                ' Example: for serial 8 the text is "Update Checks set [Coinrate]=@Coinrate where
                ' Serial=8", with the decimal sent as a parameter.
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim cn As SqlClient.SqlConnection = Nothing
                Dim IsWithinTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    cn = New SqlClient.SqlConnection(ConStr)
                Else
                    cn = DBTrans.Connection
                    IsWithinTrans = True
                End If
                Using cmd As New SqlClient.SqlCommand(sqlQuery.ToString, cn)
                    sqlQuery = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If IsWithinTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not IsWithinTrans Then cn.Close()
                    Catch ex As Exception
                        If IsWithinTrans Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Checks.Coinrate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsWithinTrans Then cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache takes the Decimal exactly as given. No rounding to the column's scale
                ' is applied in memory, so a later read from the database may differ.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' These names serve both as column names and as parameter names, so renaming one changes both.
    ''' Values outside the list fall back to the member's text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        ' Each member maps to a literal. A member renamed in the enum keeps returning its literal
        ' here until the matching case changes.
        Select Case Col
            Case EnumColumns.Paydate
                Return "Paydate"
            Case EnumColumns.Amount
                Return "Amount"
            Case EnumColumns.Person
                Return "Person"
            Case EnumColumns.Bankname
                Return "Bankname"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Rejected
                Return "Rejected"
            Case EnumColumns.Checktype
                Return "Checktype"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Manualno
                Return "Manualno"
            Case EnumColumns.Safe
                Return "Safe"
            Case EnumColumns.Bank
                Return "Bank"
            Case EnumColumns.Closetext
                Return "Closetext"
            Case EnumColumns.Closedate
                Return "Closedate"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.NoColumnName
                ' An empty name is what lets Getfilters write a term with no column, such as an
                ' operator and value only.
                Return ""
        End Select
        ' Values outside the listed members fall back to the enum's own text. Example: CType(99,
        ' EnumColumns) returns "99".
        Return Col.ToString
    End Function
    ''' <summary>
    ''' This returns "" when there is nothing to sort. Example: Amount desc then Serial gives "
    ''' order by [Amount] desc,[Serial]". RandomResults adds ",newid()" as the last key.
    ''' </summary>
    Private Function GetSortQuery( _
                    ByVal SortCols As List(Of SortColumn), _
                    Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New Text.StringBuilder
        With sb
            ' A SortCols of Nothing and an empty list both produce no ORDER BY from the column
            ' part.
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each Col As SortColumn In SortCols
                        ' Each name is bracketed. IIf evaluates both branches, which is harmless
                        ' here because both are literals.
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc = True, " desc", "")).Append(",")
                    Next
                    ' Removing the last character drops the trailing comma after the final key.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' A non-empty builder means " order by" is already written.
                If sb.Length > 0 Then
                    ' With keys already written, newid() becomes the last tie-breaker rather than
                    ' the whole order.
                    .Append(",").Append("newid()")
                Else
                    ' The trailing space keeps anything appended later apart from newid().
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb.ToString
    End Function
    ''' <summary>
    ''' This builds the tail of the WHERE clause from the filters, in list order. Each term is
    ''' written as: connector, optional "(", column, operator, value, optional ")". Parameter
    ''' objects are collected into PList for the caller to attach.
    ''' </summary>
    Private Function Getfilters( _
                ByVal Filters As List(Of Criteria), _
                ByRef PList As List(Of SqlClient.SqlParameter)) As String
        ' With Filters Nothing the result is "", and the WHERE clause ends at "Serial<>0".
        Dim sb As New Text.StringBuilder
        If Not IsNothing(Filters) Then
            With sb
                Dim AddCriteriaToQuery As Boolean = True
                For Each Filter As Criteria In Filters
                    ' The flag is reset for each criterion, so one skipped range term does not
                    ' affect the terms after it.
                    AddCriteriaToQuery = True
                    ' A RangeValues term whose RangeInfo is disabled is skipped whole, including
                    ' its connector and brackets. Brackets must therefore not sit on a range term
                    ' that can be disabled.
                    If Filter.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Filter.KeyValue) Then
                            ' KeyValue must be a RangeInfo for a RangeValues term, or CType
                            ' throws.
                            AddCriteriaToQuery = CType(Filter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If AddCriteriaToQuery Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                ' The connector comes first so that each term extends the
                                ' condition already written, starting with "Serial<>0".
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, so the term's text is joined straight
                            ' onto whatever came before it.
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                ' An open bracket comes after the connector. Example: OR_ with
                                ' OpenBracket writes " or (".
                                .Append("(")
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operator text comes first and wraps the column
                                ' and value as a call. Example: a Txt Contains on Remarks with
                                ' value "cash" writes the operator text followed by "(Remarks,
                                ' @FilterValue0)".
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        Select Case Filter.ColName
                            ' NoColumnName adds nothing here, so the term starts straight with its
                            ' operator or value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator, so the value directly follows the
                            ' column, or the connector when there is no column.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter from AddFilterParameter, numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' The search phrase is rewritten by GetSearchQuery, and
                                        ' the rewritten text is sent as one parameter.
                                        .Append(AddFilterParameter(GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Filter.KeyValue.ToString, PList))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The integer list is turned into text by GetSerialsStrFromList
                                ' and appended directly, not as parameters.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' An Int value is written into the text as a literal. A KeyValue
                                ' that CInt cannot convert throws here.
                                .Append(CInt(Filter.KeyValue))
                            Case EnumDataType.RangeValues
                                ' The flag is always True here, because a disabled range term
                                ' skipped this whole block.
                                If AddCriteriaToQuery Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' Both range ends become numbered parameters. Example:
                                        ' with PList empty, this appends "@FilterValue0 And
                                        ' @FilterValue1".
                                        sb.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Every other data type is passed as a numbered parameter, and a
                                ' Nothing value is sent as DBNull.
                                .Append(AddFilterParameter(Filter.KeyValue, PList))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' This closes the call opened for Contains, before any closing
                                ' bracket of the term.
                                .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                ' A close bracket ends the term, so a group spans from its
                                ' OpenBracket term through its CloseBracket term.
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        ' The result starts with a connector unless the first term uses Empty_, which is why it is
        ' appended after "Serial<>0 ".
        Return sb.ToString
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlClient.SqlParameter)) As String
        ' The name is numbered by the list's size, so parameters are named @FilterValue0,
        ' @FilterValue1 and so on in the order they are added. Names stay unique because one PList
        ' serves the whole query.
        Dim ParamName As String = "@FilterValue" & CStr(PList.Count)
        ' A Nothing value is replaced by DBNull.Value, because SqlClient would not send a
        ' parameter whose Value is Nothing.
        PList.Add(New SqlClient.SqlParameter(ParamName, If(IsNothing(Value), CObj(DBNull.Value), Value)))
        Return ParamName
    End Function
    ''' <summary>
    ''' This turns a search phrase into a full-text style condition. Words are split on single
    ''' spaces and joined with And or Or. Words inside double quotes are joined with near. Example:
    ''' cash "blue ink" with And_ gives cash And "blue near ink". Empty words from consecutive
    ''' spaces are dropped. A ContainsType other than And_ or OR_ adds no separator, so the words
    ''' run together.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strResult As New Text.StringBuilder
        ' The phrase is split only on the space character, so tabs or line breaks stay inside
        ' words.
        Dim lst() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim IsDoubleQuoteStart As Boolean = False
        With strResult
            ' Separators are written before each word after the first, so the result never starts
            ' or ends with one.
            For i = 0 To lst.Length - 1
                If i <> 0 Then
                    If IsDoubleQuoteStart Then
                        ' A token that is only a double quote suppresses near on both of its
                        ' sides.
                        If (Not lst(i - 1) = """" And Not lst(i) = """") Then
                            .Append(" near ")
                        End If
                    Else
                        ' Outside quotes, the chosen connector joins the words. Example: cash ink
                        ' with OR_ gives cash Or ink.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' A token with an odd number of quotes flips the in-quote state; one quoted at
                ' both ends leaves it as it was.
                If (lst(i).Length - lst(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsDoubleQuoteStart Then
                        IsDoubleQuoteStart = False
                    Else
                        IsDoubleQuoteStart = True
                    End If
                End If
                ' Tokens are written unchanged, quotes included, so the quoted run keeps its
                ' quotation marks.
                strResult.Append(lst(i))
            Next
        End With
        Return strResult.ToString
    End Function
    ''' <summary>
    ''' This removes the listed words and single letters or digits, collapses whitespace and trims.
    ''' Example: "Pay the bank 5 times" becomes "Pay bank times".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Each listed word must stand alone between word boundaries, so digits inside numbers
        ' stay. Example: "Pay 15" keeps 15, while "Pay 1 5" loses both digits. An apostrophe is a
        ' boundary, so "don't" loses its t and becomes "don'".
        Dim t As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match, with one optional space on either side, is replaced by a single space, and
        ' IgnoreCase removes "The" as well as "the".
        Dim s1 As String = System.Text.RegularExpressions.Regex.Replace(s, t, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Replacing runs of whitespace leaves single spaces between the surviving words.
        s1 = System.Text.RegularExpressions.Regex.Replace(s1, "\s+", " ")
        ' Trim removes the space left where a word was stripped at the start or end.
        Return s1.Trim
    End Function
#Region "IDisposable Support"
    ''' <summary>
    ''' Set once the first Dispose call has run.
    ''' </summary>
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Dispose only drops the cached row. Connections are opened and released within each call,
        ' so none is held here.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        ' No other member checks this flag. Calls after Dispose still work, and a getter refills
        ' the cache.
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' The cache is cleared whatever value is passed for disposing, because the flag is not
        ' consulted.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
