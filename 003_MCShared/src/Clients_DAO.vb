Imports System.Data
Imports System.Data.SqlClient


''' <summary>
''' Data access for the Clients table. Each call opens its own connection unless a SqlTransaction is
''' passed. In that case the call runs on the transaction's connection and leaves opening,
''' committing and closing to the caller. Only DataObj keeps state between calls.
''' </summary>
Public Class Clients_DAO
        Inherits SoftexDAO
        Implements IDisposable
        ''' <summary>
        ''' The single client cached by the column properties, for the serial it holds: LoadItem
        ''' and any setter called with UpdateInternalObj replace it or change it.
        ''' </summary>
        Private DataObj As clientinfo = Nothing
        ''' <summary>
        ''' Backing store for TimeOut. It starts at 30, the same value the setter falls back to, so
        ''' it is always at least 1. LoadItem, SaveData, DeleteItem, GetDataTable, UpdateDataTbl and
        ''' UpdateData copy it into CommandTimeout. The column property setters and the balance,
        ''' statistics and analysis queries never read it.
        ''' </summary>
        Private TimeOut_ As Integer = 30 'In Seconds
        ''' <summary>
        ''' Set to True by the first Dispose(Boolean) call. Only Dispose(Boolean) reads it, where it
        ''' stops the cached client from being cleared a second time.
        ''' </summary>
        Private disposedValue As Boolean = False
        ''' <summary>
        ''' Command timeout in seconds for the queries that apply it. Zero or negative values reset
        ''' it to 30, so 0 cannot be used for SqlCommand's no-limit meaning. TimeOut = 120 gives
        ''' 120; TimeOut = 0 gives 30.
        ''' </summary>
        Property TimeOut() As Integer
            Set(ByVal Value As Integer)
                If Value <= 0 Then
                    TimeOut_ = 30
                Else
                    ' A positive value is kept as given, with no upper bound. A value of 600 lets
                    ' each query that applies TimeOut run for ten minutes before SqlCommand gives
                    ' up.
                    TimeOut_ = Value
                End If
            End Set
            Get
                Return TimeOut_
            End Get
        End Property

#Region "    Constructors    "
        ''' <summary>
        ''' The connection string and database name go to SoftexDAO. ConStr, which every method that
        ''' opens its own connection reads, is not declared in this class. No connection is opened
        ''' here, and DataObj starts as Nothing, so the first column property read always goes to
        ''' the database.
        ''' </summary>
        Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
            MyBase.new(ConStr_, DBName_)
        End Sub
#End Region

#Region "    Methods    "
#Region "   Load One Item   "
        ''' <summary>
        ''' Reads one client by serial. NULL columns keep the clientinfo defaults: "" for text and 0
        ''' for numbers. A serial with no row returns an object with Serial 0 rather than Nothing,
        ''' and a database error returns Nothing. With UpdateInternalObj the result replaces the
        ''' cached DataObj, even when it is Nothing.
        ''' </summary>
        Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As _
                clientinfo
            ' Created before the query, so a serial with no row still returns an object with
            ' clientinfo's defaults. Its Serial stays 0 until a row is actually read.
            Dim ObjClient As New clientinfo
            ' The Using blocks dispose the command and the connection on every exit path,
            ' including after the catch below. The explicit Close further down is therefore
            ' reached only when the read succeeded.
            Using Connection As New SqlClient.SqlConnection(ConStr)
                ' The serial column name comes from GetColumnName and is bracketed, while the
                ' serial value travels as @Serial. For serial 42 the text is select * from
                ' [Clients] where [Serial]=@Serial, with @Serial set to 42.
                Using Command As _
                    New SqlClient.SqlCommand("select * from [Clients] where [" & GetColumnName(EnumColumns.Serial) & _
                                             "]=@Serial", Connection)
                    ' AddWithValue infers the SQL type from the Integer argument, so @Serial is
                    ' sent as an int.
                    Command.Parameters.AddWithValue("@Serial", Serial)
                    Try
                        ' TimeOut is never below 1, so this read always has a finite time limit.
                        Command.CommandTimeout = TimeOut
                        ' Opening inside the Try means an unreachable server or a bad connection
                        ' string is logged and turns the result into Nothing instead of escaping
                        ' to the caller.
                        Connection.Open()
                        ' The reader is not wrapped in Using. On the success path it is closed
                        ' explicitly below. If a column read throws, disposing the connection at
                        ' the end of the outer Using ends it.
                        Dim Reader As SqlDataReader = Command.ExecuteReader
                        ' Only one Read is made, so if several rows carried the same serial only
                        ' the first one returned would be mapped.
                        If Reader.Read Then
                            ' Serial is set only when a row was read, so callers can tell a
                            ' missing client (Serial 0) from a found one.
                            ObjClient.Serial = Serial
                            ' Every column is looked up by name, so the column order of select *
                            ' does not matter. Each lookup happens twice, once for the DBNull test
                            ' and once for the value. A column missing from the table makes the
                            ' indexer throw IndexOutOfRangeException, which the catch turns into a
                            ' Nothing result.
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Name))) Then _
                                ObjClient.Name = CStr(Reader(GetColumnName(EnumColumns.Name)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Phone))) Then _
                                ObjClient.Phone = CStr(Reader(GetColumnName(EnumColumns.Phone)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Fax))) Then _
                                ObjClient.Fax = CStr(Reader(GetColumnName(EnumColumns.Fax)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Mobile))) Then _
                                ObjClient.Mobile = CStr(Reader(GetColumnName(EnumColumns.Mobile)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Address))) Then _
                                ObjClient.Address = CStr(Reader(GetColumnName(EnumColumns.Address)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Person))) Then _
                                ObjClient.Person = CStr(Reader(GetColumnName(EnumColumns.Person)))
                            ' CDec accepts any numeric column type here, so money, decimal or
                            ' float columns all fill Climit. A value that does not convert throws,
                            ' and the whole load then returns Nothing.
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Climit))) Then _
                                ObjClient.Climit = CDec(Reader(GetColumnName(EnumColumns.Climit)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then _
                                ObjClient.Status = CInt(Reader(GetColumnName(EnumColumns.Status)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.City))) Then _
                                ObjClient.City = CInt(Reader(GetColumnName(EnumColumns.City)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Area))) Then _
                                ObjClient.Area = CInt(Reader(GetColumnName(EnumColumns.Area)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Ctype_))) Then _
                                ObjClient.Ctype_ = CInt(Reader(GetColumnName(EnumColumns.Ctype_)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Branch))) Then _
                                ObjClient.Branch = CInt(Reader(GetColumnName(EnumColumns.Branch)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Taxesno))) Then _
                                ObjClient.Taxesno = CStr(Reader(GetColumnName(EnumColumns.Taxesno)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Commercialno))) Then _
                                ObjClient.Commercialno = CStr(Reader(GetColumnName(EnumColumns.Commercialno)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Email))) Then _
                                ObjClient.Email = CStr(Reader(GetColumnName(EnumColumns.Email)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Freedays))) Then _
                                ObjClient.Freedays = CInt(Reader(GetColumnName(EnumColumns.Freedays)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Code))) Then _
                                ObjClient.Code = CInt(Reader(GetColumnName(EnumColumns.Code)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Paymenttype))) Then _
                                ObjClient.Paymenttype = CInt(Reader(GetColumnName(EnumColumns.Paymenttype)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Salesman))) Then _
                                ObjClient.Salesman = CInt(Reader(GetColumnName(EnumColumns.Salesman)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Allowcoin))) Then _
                                ObjClient.Allowcoin = CInt(Reader(GetColumnName(EnumColumns.Allowcoin)))
                            ' Servernow is read here even though the insert and the update in
                            ' SaveData leave this column out. A loaded object can therefore show a
                            ' value that SaveData never wrote.
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then _
                                ObjClient.Servernow = CDate(Reader(GetColumnName(EnumColumns.Servernow)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then _
                                ObjClient.Scode = CInt(Reader(GetColumnName(EnumColumns.Scode)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.DiffCacheTime))) Then _
                                ObjClient.DiffCacheTime = CInt(Reader(GetColumnName(EnumColumns.DiffCacheTime)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.ManualCode))) Then _
                                ObjClient.ManualCode = CStr(Reader(GetColumnName(EnumColumns.ManualCode)))
                            ' This limit goes through CDec, like Climit. The days limit that
                            ' follows goes through CInt, which would round a fractional value to
                            ' the nearest integer, with halves going to the even neighbour, so 2.5
                            ' gives 2.
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.MaxAllowedUnpaidChecks))) Then _
                                ObjClient.MaxAllowedUnpaidChecks =
                                CDec(Reader(GetColumnName(EnumColumns.MaxAllowedUnpaidChecks)))
                            If Not IsDBNull(Reader(GetColumnName(EnumColumns.MaxAllowedChecksCreditDays))) Then _
                                ObjClient.MaxAllowedChecksCreditDays =
                                CInt(Reader(GetColumnName(EnumColumns.MaxAllowedChecksCreditDays)))
                        End If
                        ' The reader has to be closed before the connection. Setting it to Nothing
                        ' afterwards only drops the local reference.
                        Reader.Close()
                        Reader = Nothing
                        Connection.Close()
                    Catch ex As Exception
                        ' The tag names this method, so the log entry can be matched to this load.
                        LogError(ex, " :: Clients.LoadItem")
                        ' Nothing marks a failure, as distinct from the empty object returned for
                        ' a missing row.
                        ObjClient = Nothing
                    End Try
                End Using
            End Using
            ' This step sits outside the Try and after both Using blocks, so it runs the same way
            ' after success, after a missing row and after a failure.
            If UpdateInternalObj Then
                ' A Nothing result clears the cache, and an empty result caches an object with
                ' Serial 0. Loading missing serial 7 therefore caches Serial 0, so the next
                ' property read for serial 7 misses the cache and queries again.
                DataObj = ObjClient
            End If
            ' Callers tell three outcomes apart: Nothing for a failed query, Serial 0 for a
            ' missing row, and the requested serial for a row that was found.
            Return ObjClient
        End Function
#End Region

#Region "   Save   "
        ''' <summary>
        ''' Inserts a client when Serial is 0, and otherwise updates the row with that serial. On
        ''' success the result carries the serial, which for an insert is the new identity. On any
        ''' failure it carries 0. Errors are logged and never rethrown, even inside a caller's
        ''' transaction, so callers must check the result.
        ''' </summary>
        Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Phone As String, _
                                 ByVal Fax As String, ByVal Mobile As String, ByVal Address As String, _
                                 ByVal Person As String, ByVal Climit As Decimal, ByVal Status As Integer, _
                                 ByVal City As Integer, ByVal Area As Integer, ByVal Ctype_ As Integer, _
                                 ByVal Branch As Integer, ByVal Taxesno As String, _
                                 ByVal Commercialno As String, ByVal Email As String, ByVal Freedays As Integer, _
                                 ByVal Code As Integer, ByVal Paymenttype As Integer, _
                                 ByVal Salesman As Integer, ByVal Allowcoin As Integer, _
                                 ByVal Scode As Integer, ByVal DiffCacheTime As Integer, _
                                 ByVal ManualCode As String, ByVal MaxAllowedUnpaidChecks As Decimal, _
                                 ByVal MaxAllowedChecksCreditDays As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As _
                SaveResult
            ' Holds either the INSERT or the UPDATE text. It is dropped once the command has taken
            ' its string.
            Dim sb As New System.Text.StringBuilder
            ' Finish is called on the success path and in both catch branches, so every run that
            ' reaches the Try completes this object before it is returned.
            Dim Result As New SaveResult
            ' Holds either a fresh connection owned by this call or the connection borrowed from
            ' the caller's transaction.
            Dim Cnn As SqlConnection = Nothing
            ' Records which of the two cases applies. It decides below who opens, closes and
            ' disposes the connection and whether the command gets the transaction.
            Dim Trans_Flag As Boolean = False
            ' With a caller's transaction the command runs on that transaction's connection, which
            ' this method never opens, closes or disposes. Otherwise it owns a fresh connection
            ' for this call only.
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
                Trans_Flag = True
            End If
            ' Only exactly 0 means insert. Any other value, including a negative one, takes the
            ' update path and targets the row with that serial.
            If Serial = 0 Then
                ' @newcode is set from @@identity, which is the last identity value generated in
                ' the session, including by triggers.
                sb.Append("Insert Into Clients ([").Append(GetColumnName(EnumColumns.Name)).Append("],[").Append(GetColumnName(EnumColumns.Phone)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Fax)).Append("],[").Append(GetColumnName(EnumColumns.Mobile)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Address)).Append("],[").Append(GetColumnName(EnumColumns.Person)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Climit)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.City)).Append("],[").Append(GetColumnName(EnumColumns.Area)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Ctype_)).Append("],[").Append(GetColumnName(EnumColumns.Branch)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Taxesno)).Append("],[").Append(GetColumnName(EnumColumns.Commercialno)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Email)).Append("],[").Append(GetColumnName(EnumColumns.Freedays)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Code)).Append("],[").Append(GetColumnName(EnumColumns.Paymenttype)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Salesman)).Append("],[").Append(GetColumnName(EnumColumns.Allowcoin)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.DiffCacheTime)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.ManualCode)).Append("],[").Append(GetColumnName(EnumColumns.MaxAllowedUnpaidChecks)).Append( _
                          "],[").Append(GetColumnName(EnumColumns.MaxAllowedChecksCreditDays)).Append( _
                          "]) Values (@Name,@Phone,@Fax,@Mobile,@Address,@Person,@Climit,@Status,@City,@Area,@Ctype,@Branch," & _
                          "@Taxesno,@Commercialno,@Email,@Freedays,@Code,@Paymenttype,@Salesman,@Allowcoin,@Scode,@DiffCacheTime,@ManualCode,@MaxAllowedUnpaidChecks,@MaxAllowedChecksCreditDays) set @newcode=@@identity")
            Else
                ' The update sets the same 25 columns as the insert and leaves Servernow and
                ' Serial untouched. The WHERE column Serial is written as a literal name, not
                ' through GetColumnName, and its value comes from the @Serial parameter.
                sb.Append("UPDATE Clients SET [").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name,[").Append( _
                          GetColumnName(EnumColumns.Phone)).Append("]= @Phone,[").Append(GetColumnName(EnumColumns.Fax)).Append("]= @Fax,[").Append( _
                          GetColumnName(EnumColumns.Mobile)).Append("]= @Mobile,[").Append(GetColumnName(EnumColumns.Address)).Append("]= @Address,[").Append( _
                          GetColumnName(EnumColumns.Person)).Append("]= @Person,[").Append(GetColumnName(EnumColumns.Climit)).Append("]= @Climit,[").Append( _
                          GetColumnName(EnumColumns.Status)).Append("]= @Status,[").Append(GetColumnName(EnumColumns.City)).Append("]= @City,[").Append( _
                          GetColumnName(EnumColumns.Area)).Append("]= @Area,[").Append(GetColumnName(EnumColumns.Ctype_)).Append("]= @Ctype,[").Append( _
                          GetColumnName(EnumColumns.Branch)).Append("]= @Branch,[").Append(GetColumnName(EnumColumns.Taxesno)).Append("]= @Taxesno,[").Append( _
                          GetColumnName(EnumColumns.Commercialno)).Append("]= @Commercialno,[").Append(GetColumnName(EnumColumns.Email)).Append( _
                          "]= @Email,[").Append(GetColumnName(EnumColumns.Freedays)).Append("]= @Freedays,[").Append(GetColumnName(EnumColumns.Code)).Append( _
                          "]= @Code,[").Append(GetColumnName(EnumColumns.Paymenttype)).Append("]= @Paymenttype,[").Append(GetColumnName(EnumColumns.Salesman)).Append( _
                          "]= @Salesman,[").Append(GetColumnName(EnumColumns.Allowcoin)).Append("]= @Allowcoin,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.DiffCacheTime)).Append("]= @DiffCacheTime,[").Append(GetColumnName(EnumColumns.ManualCode)).Append("]= @ManualCode,[").Append(GetColumnName(EnumColumns.MaxAllowedUnpaidChecks)).Append("]= @MaxAllowedUnpaidChecks,[").Append(GetColumnName(EnumColumns.MaxAllowedChecksCreditDays)).Append("]= @MaxAllowedChecksCreditDays where Serial=@Serial")
            End If
            ' When Cnn is borrowed from a transaction it must already be open, because this method
            ' never opens it in that case.
            Using Command As New SqlClient.SqlCommand(sb.ToString, Cnn)
                sb = Nothing
                ' Text is also SqlCommand's default command type.
                Command.CommandType = CommandType.Text
                With Command.Parameters
                    ' The timeout belongs to the command, not to the parameter collection, even
                    ' though it is set inside the With block.
                    Command.CommandTimeout = TimeOut
                    ' @Serial is added in both modes. The insert text never refers to it, so there
                    ' it is sent unused. The update's WHERE clause reads it.
                    .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                    ' Each parameter name is "@" plus the column name from GetColumnName, so these
                    ' names must match the placeholders written above. A string argument passed as
                    ' Nothing leaves its parameter without a value. SQL Server then reports it as
                    ' not supplied, and the call ends in the Error_ branch with serial 0.
                    .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Phone), Phone)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Fax), Fax)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Mobile), Mobile)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Address), Address)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Person), Person)
                    ' Climit is a Decimal, so AddWithValue sends it as a decimal parameter with
                    ' its scale kept.
                    .AddWithValue("@" & GetColumnName(EnumColumns.Climit), Climit)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                    .AddWithValue("@" & GetColumnName(EnumColumns.City), City)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Area), Area)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Ctype_), Ctype_)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Taxesno), Taxesno)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Commercialno), Commercialno)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Email), Email)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Freedays), Freedays)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Paymenttype), Paymenttype)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Salesman), Salesman)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Allowcoin), Allowcoin)
                    .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                    .AddWithValue("@" & GetColumnName(EnumColumns.DiffCacheTime), DiffCacheTime)
                    .AddWithValue("@" & GetColumnName(EnumColumns.ManualCode), ManualCode)
                    .AddWithValue("@" & GetColumnName(EnumColumns.MaxAllowedUnpaidChecks), MaxAllowedUnpaidChecks)
                    .AddWithValue("@" & GetColumnName(EnumColumns.MaxAllowedChecksCreditDays), MaxAllowedChecksCreditDays)
                    ' The output parameter is declared for both statements. Only the insert
                    ' assigns it, and it is read back only when Serial was 0.
                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                End With
                ' A command on a connection that has a pending local transaction must carry that
                ' transaction, or ExecuteNonQuery throws InvalidOperationException.
                If Trans_Flag Then
                    Command.Transaction = DBTrans
                End If
                Try
                    ' Only the method's own connection is opened here. A borrowed connection is
                    ' used in whatever state the caller left it.
                    If Not Trans_Flag Then
                        Cnn.Open()
                    End If
                    ' The affected-row count is discarded. An update therefore reports Success
                    ' whether it changed one row or none.
                    Command.ExecuteNonQuery()
                    ' For updates the passed Serial is returned unchanged, even when no row has
                    ' that serial.
                    If Serial = 0 Then
                        ' For an insert that creates identity 57, @newcode comes back as 57 and
                        ' Serial becomes 57, which Finish then reports to the caller.
                        Serial = CInt(Command.Parameters("@newcode").Value)
                    End If
                    ' Closing is skipped for a borrowed connection, which stays open for the
                    ' caller's later commands and its commit or rollback.
                    If Not Trans_Flag Then
                        Cnn.Close()
                    End If
                    ' The third argument is an empty string on every path of this method.
                    Result.Finish(Serial, SoftexDAO.Result.Success, "")
                Catch sql_exp As SqlException
                    ' This catch comes before the generic one because SqlException derives from
                    ' Exception. In the other order the generic catch would take every error.
                    LogError(sql_exp, " ::Clients.SaveData")
                    ' SQL Server error 2601 is a duplicate key row in a unique index, and it is
                    ' reported as SavedBefore.
                    If sql_exp.Number = 2601 Then
                        Result.Finish(0, SoftexDAO.Result.SavedBefore, "")
                    Else
                        Result.Finish(0, SoftexDAO.Result.Error_, "")
                    End If
                Catch ex As Exception
                    ' Failures that are not SqlException land here and are reported as Error_ with
                    ' serial 0. Examples are an InvalidOperationException from a closed borrowed
                    ' connection or a failed CInt of @newcode.
                    LogError(ex, " ::Clients.SaveData")
                    Result.Finish(0, SoftexDAO.Result.Error_, "")
                Finally
                    ' Dispose runs on every path for an owned connection, including after a failed
                    ' Open. A borrowed connection is never disposed here.
                    If Not Trans_Flag Then
                        Cnn.Dispose()
                    End If
                End Try
            End Using
            ' Callers read the serial and the result kind from this object, because nothing is
            ' thrown to them.
            Return Result
        End Function
#End Region

#Region "   Delete   "
        ''' <summary>
        ''' Error_ is the zero value, so an unassigned result reads as Error_.
        ''' </summary>
        Enum EnumDeleteClient
            ''' <summary>
            ''' Value 0, so a result variable declared without assignment starts as Error_.
            ''' </summary>
            Error_
            ''' <summary>
            ''' Value 1. It is assigned only after the DELETE statement returned without error.
            ''' </summary>
            [Success]
        End Enum
        ''' <summary>
        ''' Deletes one client by serial. Without a transaction, a failure returns Error_. Inside a
        ''' caller's transaction, a failure is logged and a new, empty Exception is thrown so batch
        ''' callers roll back; the original exception appears only in the log. A serial with no row
        ''' still returns Success, because the affected row count is not read.
        ''' </summary>
        Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As _
                EnumDeleteClient
            Dim Cnn As SqlConnection = Nothing
            ' It starts at Error_ because that is the enum's zero member. Every path that returns
            ' assigns it explicitly anyway.
            Dim Result As EnumDeleteClient
            Dim Trans_Flag As Boolean = False
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
                Trans_Flag = True
            End If
            ' The table and column names are literal here rather than coming from GetColumnName,
            ' and only the serial is a parameter. For serial 9 the statement removes the row whose
            ' Serial is 9, or nothing if no such row exists.
            Using Command As New SqlClient.SqlCommand("DELETE FROM Clients WHERE Serial=@Serial", Cnn)
                Command.CommandType = CommandType.Text
                With Command.Parameters
                    ' The timeout is set on the command even though this line sits inside the
                    ' parameters' With block.
                    Command.CommandTimeout = TimeOut
                    .AddWithValue("@Serial", Serial)
                End With
                Try
                    ' Attaching the transaction or opening the own connection happens inside the
                    ' Try, so a failed Open is caught and returned as Error_.
                    If Trans_Flag Then
                        Command.Transaction = DBTrans
                    Else
                        Cnn.Open()
                    End If
                    ' The number of deleted rows is not checked, so 0 rows and 1 row both lead to
                    ' Success.
                    Command.ExecuteNonQuery()
                    If Not Trans_Flag Then
                        Cnn.Close()
                    End If
                    ' Success is set only after ExecuteNonQuery returned without throwing.
                    Result = EnumDeleteClient.Success
                Catch ex As Exception
                    LogError(ex, " ::Clients.DeleteItem")
                    If Trans_Flag Then
                        ' The borrowed connection stays open, because the Finally only disposes
                        ' owned connections. Whether to roll back is left to the caller.
                        Throw New Exception()
                    Else
                        ' Without a transaction there is nothing to roll back, since the single
                        ' DELETE either ran or failed on its own.
                        Result = EnumDeleteClient.Error_
                    End If
                Finally
                    ' Only the connection this call created is disposed. A transaction's
                    ' connection must outlive the call.
                    If Not Trans_Flag Then
                        Cnn.Dispose()
                    End If
                End Try
            End Using
            Return Result
        End Function
        ''' <summary>
        ''' Deletes all listed serials in one transaction. Without a caller transaction it opens its
        ''' own, commits when every delete succeeds and rolls back on the first failure. With a
        ''' caller transaction it rethrows so the caller can roll back. An empty list commits
        ''' nothing and returns True.
        ''' </summary>
        Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) _
            As _
            Boolean
            ' Stays False unless the loop finishes and, in own mode, the commit succeeds.
            Dim Sucss As Boolean = False
            Dim Cnn As SqlConnection = Nothing
            Dim Trans_Flag As Boolean = False
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
                Trans_Flag = True
            End If
            Try
                ' The own connection is opened once here and shared by every DeleteItem call
                ' through DBTrans, so DeleteItem never opens connections of its own during the
                ' loop.
                If Not Trans_Flag Then
                    Cnn.Open()
                    ' DBTrans is ByRef, so a caller that passed a variable holding Nothing holds
                    ' this method's transaction during the call. It is set back to Nothing once
                    ' committed or rolled back.
                    DBTrans = Cnn.BeginTransaction()
                End If
                ' A Serials list that is Nothing makes For Each throw NullReferenceException. The
                ' catch below handles it like any other failure and rolls back the transaction
                ' already begun.
                For Each Serial As Integer In Serials
                    ' Inside the transaction DeleteItem throws instead of returning Error_, so
                    ' failures reach the catch by either path.
                    If DeleteItem(Serial, DBTrans) <> EnumDeleteClient.Success Then
                        Throw New Exception()
                    End If
                Next
                ' The commit comes only after every serial was deleted. With serials 3, 5 and 8, a
                ' failure on 8 rolls back the deletes of 3 and 5, so either all three rows go or
                ' none do.
                If Not Trans_Flag Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Cnn.Close()
                End If
                ' Reached in both modes only when no delete failed. In borrowed mode nothing has
                ' been committed yet.
                Sucss = True
            Catch ex As Exception
                LogError(ex, " ::Clients.DeleteSomeItems")
                Sucss = False
                ' In borrowed mode the method never returns False. It throws, and the caller's
                ' transaction stays pending for the caller to roll back.
                If Trans_Flag Then
                    Throw New Exception
                Else
                    ' DBTrans is still Nothing when the failure came from Cnn.Open, before any
                    ' transaction began, so the rollback is skipped in that case.
                    If Not IsNothing(DBTrans) Then _
                        DBTrans.Rollback()
                    DBTrans = Nothing
                    ' Dispose also closes the own connection if it is still open after the
                    ' rollback.
                    Cnn.Dispose()
                End If
            End Try
            Return Sucss
        End Function
        ''' <summary>
        ''' Resolves the filters to serials and deletes them through the list overload. Nothing or
        ''' an empty Filters list matches every client with a non-zero serial, so all of them are
        ''' deleted.
        ''' </summary>
        Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) _
            As _
            Boolean
            Dim Sucss As Boolean = False
            ' Only the Serial column is selected, so the lookup returns one integer per matching
            ' client.
            Dim Cols As New List(Of EnumColumns)
            Cols.Add(EnumColumns.Serial)
            Dim Serials As List(Of Integer) = New List(Of Integer)
            ' The serial lookup runs in the same transaction when one is given, so it sees the
            ' caller's uncommitted rows. It uses no paging, no TOP, no sorting and no grouping.
            Dim Ds As DataSet = GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, DBTrans)
            ' An empty table collection arises only when GetDataTable failed without a
            ' transaction. With a transaction GetDataTable throws instead, and that exception
            ' leaves this method uncaught.
            If Ds.Tables.Count = 0 Then Return False
            For Each Row As DataRow In Ds.Tables(0).Rows
                ' GetDataTable never returns rows with serial 0, so every serial collected here is
                ' non-zero.
                Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
            Next
            ' DBTrans is passed ByRef, so in own mode the list overload's transaction also passes
            ' through the caller's variable while it runs. A lookup that matched nothing sends an
            ' empty list, which commits an empty transaction and gives True.
            If DeleteSomeItems(Serials, DBTrans) Then
                Sucss = True
            End If
            Return Sucss
        End Function
#End Region

#Region "   Get Data Table   "
        ''' <summary>
        ''' Builds one SELECT over clients from the chosen columns, the Serial&lt;&gt;0 base
        ''' condition, the filters, an optional GROUP BY, and either a plain ORDER BY with TOP or a
        ''' ROW_NUMBER page. It runs on its own connection or on the caller's transaction. Example
        ''' without paging: columns Name and Phone, ResultsCount 5 and a Name sort give select  top
        ''' 5 Name,Phone From [clients] where Serial&lt;&gt;0  order by [Name].
        ''' </summary>
        Function GetDataTable _
            (ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
             Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = Nothing, _
             Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, _
             Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) _
            As DataSet
            Dim SelectStr As New System.Text.StringBuilder
            ' Receives the parameters that Getfilters creates for text, range and other values.
            ' They are attached to the command once the text is complete.
            Dim PList As New List(Of SqlParameter)()
            Dim RetRowNumbers As Boolean = False
            ' A RowNumber that is Nothing or disabled gives the plain select, where TOP is applied
            ' directly after select.
            If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
                RetRowNumbers = True
            End If
            With SelectStr
                If RetRowNumbers Then
                    ' With row numbers the select list is wrapped in a CTE named tbl. TOP is then
                    ' applied to the outer select after paging, not inside the CTE.
                    .Append("with tbl as (select ")
                Else
                    .Append("select ")
                    ' ResultsCount defaults to 0 (Nothing), which means no TOP limit. Negative
                    ' values also mean no limit.
                    If ResultsCount > 0 Then
                        .Append(" top ").Append(ResultsCount).Append(" ")
                    End If
                End If
                ' Column names are written without brackets here, unlike in GetSortQuery and
                ' SaveData.
                For Each Col As EnumColumns In Cols
                    ' GetColumnName maps AllColumns to an empty name, so it is written as * here.
                    ' Together with row numbers this yields "*,Row_number() ...".
                    If Col.ToString = "AllColumns" Then
                        .Append("*").Append(",")
                    Else
                        .Append(GetColumnName(Col)).Append(",")
                    End If
                Next
                ' The trailing comma from the column loop is kept here because Row_number()
                ' follows it as the last select item.
                If RetRowNumbers Then
                    ' With sort column Name descending and row numbers on, this writes
                    ' Row_number() over ( order by, and the next step adds [Name] desc.
                    .Append("Row_number() over ( order by ")
                    ' True means the OVER clause already has its ordering. It is cleared when no
                    ' sort columns exist, so a default is picked below.
                    Dim Sort_Flag As Boolean = True
                    If Not IsNothing(SortColumns) Then
                        If SortColumns.Count > 0 Then
                            ' GetSortQuery returns text starting with " order by ", and those ten
                            ' characters are cut because OVER already wrote its own. With
                            ' RandomResults the text ends in ,newid(), so the page order is
                            ' random. Without sort columns, RandomResults has no effect in this
                            ' path.
                            .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                        Else
                            Sort_Flag = False
                        End If
                    Else
                        Sort_Flag = False
                    End If
                    ' ROW_NUMBER needs an ORDER BY, so an order is picked when no sort columns are
                    ' given. EnumColumns has a member named Serial, so this scan finds it and orders
                    ' by serial. Cols(0) is used only when a group by leaves serial out.
                    If Not Sort_Flag Then
                        'In case the sort columns are not defined.
                        Dim arr = [Enum].GetNames(GetType(EnumColumns))
                        For i As Integer = 0 To arr.Length - 1
                            If arr(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                                ' The lowercase name serial is written directly rather than
                                ' through GetColumnName.
                                .Append("serial")
                                Sort_Flag = True
                                Exit For
                            End If
                        Next
                        If Not Sort_Flag Then
                            ' Used only when GroupBy leaves Serial out, so the row numbering then
                            ' follows the first selected column.
                            .Append(GetColumnName(Cols(0)))
                        End If
                    End If
                    .Append(") as 'RowNumber'")
                Else
                    ' Without row numbers the trailing comma from the column loop must go, or FROM
                    ' would follow a dangling comma.
                    .Remove(.Length - 1, 1)
                End If
                ' Serial<>0 is always present, so every filter is appended after it with its own
                ' leading and/or connector. Rows with serial 0 are never returned by any query
                ' built here.
                .Append(" From [clients] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
                ' The filter text and its parameters are produced together, so PList ends up
                ' holding exactly the parameters this text names. Nothing as Filters adds nothing
                ' here.
                .Append(Getfilters(Filters, PList))
                ' Every selected column that is not an aggregate must also be listed in GroupBy,
                ' or SQL Server rejects the query.
                If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each gCol As EnumColumns In GroupBy
                        .Append(GetColumnName(gCol)).Append(",")
                    Next
                    ' Removes the trailing comma, so GroupBy City and Area gives " Group by
                    ' City,Area".
                    .Remove(.Length - 1, 1)
                End If
                If Not RetRowNumbers Then
                    ' In the row-number path the ordering lives inside OVER, so no ORDER BY is
                    ' added to the CTE body.
                    .Append(GetSortQuery(SortColumns, RandomResults))
                Else
                    ' Closes the CTE and starts the outer select that reads from tbl.
                    .Append(")select ")
                    ' Captures the CTE text up to and including ")select " before TOP is added.
                    ' The count statement at the end reuses this same CTE, so the total is counted
                    ' without the row limit.
                    Dim tmp As String = .ToString
                    If ResultsCount > 0 Then
                        ' ResultsCount 10 with rows 1 to 50 requested returns only rows 1 to 10,
                        ' because TOP is applied to the outer select after the between filter.
                        .Append(" top ").Append(ResultsCount)
                    End If
                    .Append(" * from tbl")
                    ' The page bounds are converted with CInt and written into the SQL text as
                    ' literals.
                    If RowNumber.Enable Then
                        ' Page 2 with a page size of 10 uses FromValue 11 and ToValue 20, which
                        ' gives where RowNumber between 11 and 20 with both ends included.
                        .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                    End If
                    ' Sorting by RowNumber keeps the page in the order that the OVER clause
                    ' defined.
                    .Append(" order by RowNumber")
                    ' Adds a second statement that repeats the CTE and counts all its rows. The
                    ' DataSet then holds a page table d0 and a one-row table d1 with RowsCount.
                    ' For FromValue 11 and ToValue 20 over 57 matching clients, d0 holds rows 11
                    ' to 20 and d1 holds 57.
                    .Append(";").Append(tmp).Append(" count(*) as RowsCount from tbl")
                    tmp = Nothing
                End If
            End With
            ' The DataSet name D is fixed. Only the table names are changed after Fill.
            Dim oDS As New DataSet("D")
            Dim Cnn As SqlConnection = Nothing
            ' A connection borrowed from the transaction is left as the caller had it.
            ' SqlDataAdapter.Fill opens a closed connection and closes it again, and leaves an
            ' open one open.
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
            End If
            Using Command As New SqlClient.SqlCommand(SelectStr.ToString, Cnn)
                SelectStr = Nothing
                Command.CommandTimeout = TimeOut
                ' Each parameter created by Getfilters moves onto this command. The names are
                ' unique within the call because GetSqlParameterName tracked them, so two Name
                ' filters bind @Name and @Name1.
                If PList.Count > 0 Then
                    For Each para As SqlClient.SqlParameter In PList
                        Command.Parameters.Add(para)
                    Next
                    PList.Clear()
                End If
                PList = Nothing
                ' A command on a transaction's connection must carry that transaction, or Fill
                ' throws.
                If Not IsNothing(DBTrans) Then
                    Command.Transaction = DBTrans
                End If
                Using ada As New SqlClient.SqlDataAdapter(Command)
                    Try
                        ' Fill adds one table per result set. The plain select gives one table,
                        ' and the paging select gives two, the second holding the count row.
                        ada.Fill(oDS)
                        ' Tables are renamed d0, d1 in result order. Callers read the page from
                        ' Tables(0) and RowsCount from Tables(1).
                        For i As Integer = 0 To oDS.Tables.Count - 1
                            oDS.Tables(i).TableName = "d" & i
                        Next
                    Catch ex As Exception
                        LogError(ex, " ::Clients.GetDataTable")
                        ' Inside a caller's transaction the failure is rethrown with the original
                        ' text as its message, so the caller can roll back. Without a transaction
                        ' the error is only logged and the returned DataSet has no tables, so
                        ' Tables(0) on it throws.
                        If Not IsNothing(DBTrans) Then
                            Throw New Exception(ex.ToString)
                        End If
                    End Try
                End Using
            End Using
            ' Without a transaction a failure returns an empty DataSet rather than Nothing.
            ' Callers therefore test Tables.Count, as the filters overload of DeleteSomeItems
            ' does.
            Return oDS
        End Function
#End Region

#Region "   Update data Table   "
        ''' <summary>
        ''' Writes the Added, Modified and Deleted rows of Tablex to Clients in one transaction.
        ''' Inserts and updates use the same Columns, and PrimaryColumn is the update key. Unchanged
        ''' and Detached rows are skipped. Row states are not accepted here, so Added rows remain
        ''' Added after the call.
        ''' </summary>
        Function UpdateDataTbl(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), _
                               ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) _
            As Boolean
            ' The three builders are filled in one loop, so the insert column list, its value list
            ' and the update SET list all follow the order of Columns.
            Dim Insertsb As New System.Text.StringBuilder("Insert Into Clients (")
            Dim Success As Boolean
            Dim UpdateSb As New System.Text.StringBuilder("Update Clients set ")
            Dim Values As New System.Text.StringBuilder
            ' Columns must hold at least one column and must leave out PrimaryColumn. A listed key
            ' column would be set in the update, and its parameter would be added twice. Inserts
            ' list only Columns, so a value for Serial comes from the database, as in SaveData.
            For Each Col As EnumColumns In Columns
                ' With Columns Name and Phone and PrimaryColumn Serial, the insert becomes Insert
                ' Into Clients ([Name],[Phone]) values (@Name,@Phone); set @newcode=@@identity.
                ' The update becomes Update Clients set Name=@Name,Phone=@Phone where
                ' Serial=@Serial.
                Insertsb.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
                ' A comma goes before every value except the first, so Values never has a trailing
                ' comma to remove.
                If Values.Length <> 0 Then
                    Values.Append(",")
                End If
                Values.Append("@").Append(GetColumnName(Col))
                UpdateSb.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
            Next
            ' Removes the comma after the last bracketed column name before the value list is
            ' added.
            Insertsb.Remove(Insertsb.Length - 1, 1)
            Insertsb.Append(") values (").Append(Values.ToString).Append("); set @newcode=@@identity")
            Values = Nothing
            UpdateSb.Remove(UpdateSb.Length - 1, 1)
            UpdateSb.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
            Dim Cnn As SqlConnection = Nothing
            Dim Trans_Flag As Boolean = False
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
                Trans_Flag = True
            End If
            ' One command serves every row. Its text and parameters are replaced for each row,
            ' while the connection and the transaction stay the same.
            Using Command As New SqlClient.SqlCommand("", Cnn)
                Try
                    If Not Trans_Flag Then
                        Cnn.Open()
                        ' As in DeleteSomeItems, the ByRef DBTrans holds this method's transaction
                        ' during the call and is set back to Nothing once it is finished.
                        DBTrans = Cnn.BeginTransaction
                    End If
                    ' Set once for the whole loop in both modes, so every insert, update and
                    ' delete runs in the same transaction.
                    Command.Transaction = DBTrans
                    ' Rows marked Deleted stay in the Rows collection until changes are accepted,
                    ' which is how the Deleted case below is reached.
                    For Each Row As DataRow In Tablex.Rows
                        Select Case Row.RowState
                            Case DataRowState.Modified, DataRowState.Added
                                If Row.RowState = DataRowState.Added Then
                                    Command.CommandText = Insertsb.ToString
                                Else
                                    Command.CommandText = UpdateSb.ToString
                                End If
                                With Command.Parameters
                                    Command.CommandTimeout = TimeOut
                                    ' Clearing first removes the previous row's parameters,
                                    ' including the output or key parameter, which differ between
                                    ' inserts and updates.
                                    .Clear()
                                    For Each Col As EnumColumns In Columns
                                        ' Values come from the row's current version, so a DBNull
                                        ' cell is sent as NULL. Each listed column must exist in
                                        ' Tablex under the name that GetColumnName returns.
                                        .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                    Next
                                    If Row.RowState = DataRowState.Added Then
                                        ' Only inserts get the output parameter, because only the
                                        ' insert text assigns @newcode.
                                        .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                    Else
                                        ' The key is read from the row's current version, like the
                                        ' other values, and is bound to the placeholder in the
                                        ' WHERE clause.
                                        .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                    End If
                                End With
                                ' Rows are written in Rows order, so an update that depends on an
                                ' earlier insert in the same table sees it within the transaction.
                                Command.ExecuteNonQuery()
                                If Row.RowState = DataRowState.Added Then
                                    ' The new identity is written into the row's Serial column
                                    ' whatever PrimaryColumn is, so Tablex must have a Serial
                                    ' column.
                                    Row(GetColumnName(EnumColumns.Serial)) = Command.Parameters("@newcode").Value
                                End If
                                Exit Select
                            Case DataRowState.Deleted
                                ' A deleted row exposes only its Original version. Inside the
                                ' transaction DeleteItem throws on failure, which rolls back the
                                ' whole batch.
                                DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                                Exit Select
                        End Select
                    Next
                    ' Only an own transaction is committed here. In borrowed mode the writes stay
                    ' pending until the caller commits.
                    If Not Trans_Flag Then
                        DBTrans.Commit()
                        DBTrans = Nothing
                        Cnn.Close()
                    End If
                    Success = True
                Catch ex As Exception
                    LogError(ex, " ::Clients.UpdateDataTbl")
                    Success = False
                    ' Inside a caller's transaction the error is rethrown as an empty Exception
                    ' after logging, leaving the rollback to the caller.
                    If Trans_Flag Then
                        Throw New Exception
                    Else
                        ' DBTrans is still Nothing when Cnn.Open failed before BeginTransaction,
                        ' so there is nothing to roll back in that case.
                        If Not IsNothing(DBTrans) Then
                            DBTrans.Rollback()
                            DBTrans = Nothing
                        End If
                        ' Disposing also closes the own connection, which the rollback path left
                        ' open.
                        Cnn.Dispose()
                    End If
                End Try
            End Using
            Return Success
        End Function

#End Region

#Region "   Update Data   "
        ''' <summary>
        ''' Sets each listed column to its value on every client matching the filters. Nothing or
        ''' empty Filters updates every client with a non-zero serial. Failures are logged and
        ''' return False, including inside a caller's transaction, where nothing is rethrown.
        ''' </summary>
        Function UpdateData(ByVal Columns As List(Of ColumnsData), ByVal Filters As List(Of Criteria), _
                            Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
            Dim UpdateSb As New System.Text.StringBuilder("Update Clients set ")
            ' Collects the filter parameters from Getfilters. The SET parameters are added to the
            ' command directly afterwards.
            Dim PList As New List(Of SqlParameter)
            With UpdateSb
                For Each Col As ColumnsData In Columns
                    ' SET parameters get a Value suffix, while Getfilters names filter parameters
                    ' after the bare column. Filtering on Name and setting Name therefore gives
                    ' @Name and @NameValue without a clash.
                    .Append(GetColumnName(Col.Column)).Append("=@").Append(GetColumnName(Col.Column)).Append("Value,")
                Next
                ' Columns must not be empty, because this removes the last character whatever it
                ' is.
                .Remove(UpdateSb.Length - 1, 1)
                ' Setting Status to 2 with no filters gives Update Clients set Status=@StatusValue
                ' where Serial<>0 , which changes every client except a row with serial 0.
                .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
                .Append(Getfilters(Filters, PList))
            End With
            Dim Success As Boolean
            Dim Cnn As SqlConnection = Nothing
            Dim Trans_Flag As Boolean = False
            If IsNothing(DBTrans) Then
                Cnn = New SqlConnection(ConStr)
            Else
                Cnn = DBTrans.Connection
                Trans_Flag = True
            End If
            ' The command takes the finished text. The builder is dropped right after.
            Using Command As New SqlClient.SqlCommand(UpdateSb.ToString, Cnn)
                UpdateSb = Nothing
                Command.CommandTimeout = TimeOut
                ' Filter parameters are attached first. They carry the names that Getfilters wrote
                ' into the WHERE text.
                If PList.Count > 0 Then
                    For Each para As SqlClient.SqlParameter In PList
                        Command.Parameters.Add(para)
                    Next
                    PList.Clear()
                End If
                PList = Nothing
                For Each Col As ColumnsData In Columns
                    ' Col.Value goes to AddWithValue unchanged, so its .NET type decides the SQL
                    ' type. The name matches the placeholder written into the SET list above.
                    Command.Parameters.AddWithValue("@" & GetColumnName(Col.Column) & "Value", Col.Value)
                Next
                ' The transaction is attached outside the Try. The connection is opened inside it,
                ' so a failed Open is logged and gives False.
                If Trans_Flag Then
                    Command.Transaction = DBTrans
                End If
                Try
                    If Not Trans_Flag Then
                        Cnn.Open()
                    End If
                    ' The affected-row count is not read, so a filter matching no clients still
                    ' returns True.
                    Command.ExecuteNonQuery()
                    If Not Trans_Flag Then
                        Cnn.Close()
                    End If
                    Success = True
                Catch ex As Exception
                    LogError(ex, " ::Clients.UpdateData")
                    Success = False
                Finally
                    ' Only an owned connection is disposed, so a borrowed one stays usable by the
                    ' caller after a failure.
                    If Not Trans_Flag Then
                        Cnn.Dispose()
                    End If
                End Try
            End Using
            Return Success
        End Function
#End Region

#Region "   Get List Of Objects   "
        ''' <summary>
        ''' Runs GetDataTable and maps each row to a clientinfo, filling only the fields named in
        ''' Cols; the rest keep their defaults. Any failure returns Nothing, including a failed
        ''' query whose DataSet has no Tables(0). No matching rows gives an empty list.
        ''' </summary>
        Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                                Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = Nothing, _
                                Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of clientinfo)
            Dim LIST As New List(Of clientinfo)
            Dim obj As clientinfo
            Try
                ' RandomResults is fixed to False here. With RowNumber, Tables(0) is the page, and
                ' the RowsCount table is not read.
                For Each row As DataRow In _
                    MyClass.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                    ' Each row gets its own object, so entries in the list never share state.
                    obj = New clientinfo
                    ' AllColumns has no case below. A Cols list holding only AllColumns therefore
                    ' selects every column but fills no field.
                    For Each CName As EnumColumns In Cols
                        ' Only the columns requested in Cols are read. GetDataTable selected
                        ' exactly those columns, so each lookup finds its column. In paging mode
                        ' the extra RowNumber column is ignored.
                        Select Case CName
                            Case EnumColumns.Name
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Name = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Serial
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Serial = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Phone
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Phone = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Fax
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Fax = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Mobile
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Mobile = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Address
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Address = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Person
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Person = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Climit
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Climit = CDec(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Status
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Status = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.City
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.City = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Area
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Area = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Ctype_
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Ctype_ = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Branch
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Branch = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Taxesno
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Taxesno = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Commercialno
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Commercialno = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Email
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Email = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Freedays
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Freedays = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Code
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Code = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Paymenttype
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Paymenttype = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Salesman
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Salesman = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Allowcoin
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Allowcoin = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Servernow
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    ' Servernow goes through CDate, so the column must hold a
                                    ' date-compatible value. A failed conversion in any row aborts
                                    ' the whole list.
                                    obj.Servernow = CDate(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.Scode
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.Scode = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.DiffCacheTime
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.DiffCacheTime = CInt(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.ManualCode
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.ManualCode = CStr(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.MaxAllowedUnpaidChecks
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.MaxAllowedUnpaidChecks = CDec(row(GetColumnName(CName)))
                                End If
                            Case EnumColumns.MaxAllowedChecksCreditDays
                                If Not IsDBNull(row(GetColumnName(CName))) Then
                                    obj.MaxAllowedChecksCreditDays = CInt(row(GetColumnName(CName)))
                                End If
                        End Select
                    Next
                    ' The object is added only after all requested columns of its row were mapped.
                    LIST.Add(obj)
                Next
            Catch ex As Exception
                LogError(ex, " :: Clients.GetListDataObj")
                ' One failing row discards every row mapped before it. Callers receive Nothing,
                ' never a partial list.
                Return Nothing
            End Try
            Return LIST
        End Function
#End Region

#Region "   Get Object   "
        ''' <summary>
        ''' Builds a clientinfo from values without touching the database. Name comes before Serial
        ''' here, unlike in SaveData, so positional calls must follow this order.
        ''' </summary>
        Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal Phone As String, ByVal Fax As String, _
                           ByVal Mobile As String, ByVal Address As String, ByVal Person As String, _
                           ByVal Climit As Decimal, ByVal Status As Integer, ByVal City As Integer, _
                           ByVal Area As Integer, ByVal Ctype_ As Integer, ByVal Branch As Integer, _
                           ByVal Taxesno As String, ByVal Commercialno As String, ByVal Email As String, _
                           ByVal Freedays As Integer, ByVal Code As Integer, ByVal Paymenttype As Integer, _
                           ByVal Salesman As Integer, ByVal Allowcoin As Integer, ByVal Servernow As Date, _
                           ByVal Scode As Integer, ByVal DiffCacheTime As Integer, ByVal ManualCode As String, _
                           ByVal MaxAllowedUnpaidChecks As Decimal, ByVal MaxAllowedChecksCreditDays As Integer) As clientinfo
            ' Values are copied as given with no checks, so a string argument of Nothing replaces
            ' clientinfo's "" default with Nothing. The result is not cached in DataObj, and no
            ' database call is made.
            Dim Obj As New clientinfo
            With Obj
                .Name = Name
                .Serial = Serial
                .Phone = Phone
                .Fax = Fax
                .Mobile = Mobile
                .Address = Address
                .Person = Person
                .Climit = Climit
                .Status = Status
                .City = City
                .Area = Area
                .Ctype_ = Ctype_
                .Branch = Branch
                .Taxesno = Taxesno
                .Commercialno = Commercialno
                .Email = Email
                .Freedays = Freedays
                .Code = Code
                .Paymenttype = Paymenttype
                .Salesman = Salesman
                .Allowcoin = Allowcoin
                ' Servernow is set here, although SaveData takes no such argument and cannot store
                ' it.
                .Servernow = Servernow
                .Scode = Scode
                .DiffCacheTime = DiffCacheTime
                .ManualCode = ManualCode
                .MaxAllowedUnpaidChecks = MaxAllowedUnpaidChecks
                .MaxAllowedChecksCreditDays = MaxAllowedChecksCreditDays
            End With
            Return Obj
        End Function
#End Region

#Region "   Get Column Data   "
#Region "   Name Getter & Setter   "
        ''' <summary>
        ''' Default property, so dao(serial) reads the client name. The getter returns the cached
        ''' DataObj when it holds Serial. Otherwise it loads the client, and that load also becomes
        ''' the cache. All the column properties below follow this same pattern.
        ''' </summary>
        Default Overloads Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                Optional ByVal UpdateInternalObj As Boolean = True, _
                                Optional ByVal DBTrans As SqlTransaction = Nothing) As _
            String
            Get
                ' AndAlso skips the Serial comparison when nothing is cached. A cached empty
                ' object with Serial 0 matches only a request for serial 0.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Name
                Else
                    ' LoadItem returns Nothing on a database error, and CheckLoaded then
                    ' throws. For a serial with no row it returns an empty object, so this gives "".
                    Return CheckLoaded(LoadItem(Serial), Serial).Name
                End If
            End Get
            Set(ByVal value As String)
                ' With UpdateDB False the row is left as it is, and only the cached object can
                ' change.
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Name)
                    ' For serial 12 the finished text is Update Clients set [Name]=@Name where
                    ' Serial=12.
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' Serial is an Integer and is written into the statement as digits. Only the
                    ' new value is passed as a parameter.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    ' The same ownership split as SaveData applies: a borrowed connection is used
                    ' as it is and is never opened, closed or disposed here.
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    ' No CommandTimeout is set here, so SqlCommand's default of 30 seconds applies
                    ' instead of TimeOut.
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' A value of Nothing leaves @Name without a value, so SQL Server reports
                        ' it as not supplied and the setter throws.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            ' The affected-row count is ignored, so setting the name of a serial
                            ' with no row completes without error.
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            ' Inside a transaction the error is rethrown in a new Exception that
                            ' carries it, without logging. Otherwise it is logged and then rethrown
                            ' the same way.
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Name")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                ' The Finally runs on every path for an owned connection,
                                ' including when the catch rethrows.
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                ' The cache is updated only after the write succeeded or was skipped, and only if it
                ' holds Serial. Otherwise it is left alone and the next getter loads the client.
                If UpdateInternalObj Then
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
                End If
            End Set
        End Property
#End Region

#Region "   Phone Getter & Setter   "
        ''' <summary>
        ''' Phone follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Phone(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                 Optional ByVal UpdateInternalObj As Boolean = True, _
                                 Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                ' A cache miss loads the whole client through LoadItem, which also replaces
                ' DataObj. Reading Phone and then Fax for the same serial therefore costs one
                ' query.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Phone
                Else
                    ' The getter takes no transaction into account. LoadItem opens its own
                    ' connection, so under SQL Server's default locking a row changed by a pending
                    ' transaction can make this read wait until that transaction ends.
                    Return CheckLoaded(LoadItem(Serial), Serial).Phone
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Phone)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 12 this gives Update Clients set [Phone]=@Phone where Serial=12.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The phone is sent as a string parameter, and only the serial is written
                        ' into the text.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                ' Only the owned-connection path logs, and the tag names the Phone
                                ' property.
                                LogError(ex, " ::Clients.Phone")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' A failed write throws before this step, so the cache never shows a phone the
                    ' database rejected.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Phone = value
                End If
            End Set
        End Property
#End Region

#Region "   Fax Getter & Setter   "
        ''' <summary>
        ''' Fax follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Fax(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                               Optional ByVal UpdateInternalObj As Boolean = True, _
                               Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Fax
                Else
                    ' For a serial with no row, LoadItem's empty object gives Fax as "". The empty
                    ' object, with Serial 0, also becomes the cache.
                    Return CheckLoaded(LoadItem(Serial), Serial).Fax
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Fax)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 30 the text is Update Clients set [Fax]=@Fax where Serial=30.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' A Nothing value is not sent as NULL. The command fails with a
                        ' parameter-not-supplied error and the setter throws.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Fax")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache changes only if it already holds this serial. Setting Fax for
                    ' serial 30 while serial 12 is cached leaves the cache untouched.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fax = value
                End If
            End Set
        End Property
#End Region

#Region "   Mobile Getter & Setter   "
        ''' <summary>
        ''' Mobile follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Mobile(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Mobile
                Else
                    ' A miss for Mobile reloads every column, so any earlier cached values for
                    ' another serial are replaced.
                    Return CheckLoaded(LoadItem(Serial), Serial).Mobile
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Mobile)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 5 the text is Update Clients set [Mobile]=@Mobile where Serial=5.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The value is passed as a parameter, so characters such as quotes are
                        ' stored exactly as given.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Mobile")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' With UpdateInternalObj False and this serial cached, the row changes but the
                    ' cache keeps the old mobile until the next LoadItem.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Mobile = value
                End If
            End Set
        End Property
#End Region

#Region "   Address Getter & Setter   "
        ''' <summary>
        ''' Address follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Address(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                   Optional ByVal UpdateInternalObj As Boolean = True, _
                                   Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Address
                Else
                    ' A serial with no row returns "" for Address, the default of the empty
                    ' object.
                    Return CheckLoaded(LoadItem(Serial), Serial).Address
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Address)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 8 the text is Update Clients set [Address]=@Address where
                    ' Serial=8.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' AddWithValue sends the string as nvarchar, sized from the value.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Address")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache update follows a write that succeeded, or a write skipped with
                    ' UpdateDB False.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Address = value
                End If
            End Set
        End Property
#End Region

#Region "   Person Getter & Setter   "
        ''' <summary>
        ''' Person follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Person(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Person
                Else
                    ' Like every getter, this one goes to the database only when the cache holds
                    ' another serial or nothing.
                    Return CheckLoaded(LoadItem(Serial), Serial).Person
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Person)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 3 the text is Update Clients set [Person]=@Person where Serial=3.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' A Nothing value makes the command fail and the setter throws. Use an
                        ' empty string to store no person.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Person")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' With UpdateInternalObj False the cache keeps the old value even though the
                    ' row changed, so the next read for this serial returns the old person.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Person = value
                End If
            End Set
        End Property
#End Region

#Region "   Climit Getter & Setter   "
        ''' <summary>
        ''' Climit is a Decimal and follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Climit(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Climit
                Else
                    ' Climit is a Decimal, so a missing row returns 0, the Decimal default.
                    Return CheckLoaded(LoadItem(Serial), Serial).Climit
                End If
            End Get
            Set(ByVal value As Decimal)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Climit)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 12 the text is Update Clients set [Climit]=@Climit where
                    ' Serial=12.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The Decimal value is sent as a decimal parameter, so a limit of 1500.50
                        ' keeps its fraction.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Climit")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache takes the same Decimal that was written.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Climit = value
                End If
            End Set
        End Property
#End Region

#Region "   Status Getter & Setter   "
        ''' <summary>
        ''' Status follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Status
                Else
                    ' A missing row returns 0 for Status, the Integer default of the empty object.
                    Return CheckLoaded(LoadItem(Serial), Serial).Status
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Status)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 12 the text is Update Clients set [Status]=@Status where
                    ' Serial=12.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The Integer value is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Status")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache changes only after the status write succeeded or was skipped.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
                End If
            End Set
        End Property
#End Region

#Region "   City Getter & Setter   "
        ''' <summary>
        ''' City follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property City(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                Optional ByVal UpdateInternalObj As Boolean = True, _
                                Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.City
                Else
                    ' A missing row returns City 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).City
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.City)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 21 the text is Update Clients set [City]=@City where Serial=21.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The city value is sent as an int parameter. No check against other
                        ' tables is made here.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.City")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache for this serial takes the new city only when UpdateInternalObj is
                    ' True.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.City = value
                End If
            End Set
        End Property
#End Region

#Region "   Area Getter & Setter   "
        ''' <summary>
        ''' Area follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Area(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                Optional ByVal UpdateInternalObj As Boolean = True, _
                                Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Area
                Else
                    ' A missing row returns Area 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Area
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Area)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 21 the text is Update Clients set [Area]=@Area where Serial=21.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Area is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Area")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache update is skipped when another serial is cached.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Area = value
                End If
            End Set
        End Property
#End Region

#Region "   Ctype_ Getter & Setter   "
        ''' <summary>
        ''' Writes the column ctype and logs under Clients.Ctype. Otherwise it follows the same
        ''' rules as Name.
        ''' </summary>
        Overloads Property Ctype_(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Ctype_
                Else
                    ' A missing row returns Ctype_ 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Ctype_
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Ctype_)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' GetColumnName maps Ctype_ to ctype, so for serial 12 the text is Update
                    ' Clients set [ctype]=@ctype where Serial=12.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The parameter name also uses ctype, matching the placeholder in the
                        ' text.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Ctype")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached field keeps its Ctype_ name even though the column is ctype.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Ctype_ = value
                End If
            End Set
        End Property
#End Region

#Region "   Branch Getter & Setter   "
        ''' <summary>
        ''' Branch follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Branch
                Else
                    ' A missing row returns Branch 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Branch
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Branch)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 4 the text is Update Clients set [Branch]=@Branch where Serial=4.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Branch is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Branch")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache is refreshed with the branch only when it already holds serial 4
                    ' in that example.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Branch = value
                End If
            End Set
        End Property
#End Region

#Region "   Taxesno Getter & Setter   "
        ''' <summary>
        ''' Taxesno follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Taxesno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                   Optional ByVal UpdateInternalObj As Boolean = True, _
                                   Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Taxesno
                Else
                    ' A missing row returns Taxesno as "".
                    Return CheckLoaded(LoadItem(Serial), Serial).Taxesno
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Taxesno)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 4 the text is Update Clients set [Taxesno]=@Taxesno where
                    ' Serial=4.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The tax number is a String, so values with leading zeros such as 00123
                        ' are stored as written.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Taxesno")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache change follows the same serial test as every other setter.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Taxesno = value
                End If
            End Set
        End Property
#End Region

#Region "   Commercialno Getter & Setter   "
        ''' <summary>
        ''' Commercialno follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Commercialno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                        Optional ByVal UpdateInternalObj As Boolean = True, _
                                        Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Commercialno
                Else
                    ' A missing row returns Commercialno as "".
                    Return CheckLoaded(LoadItem(Serial), Serial).Commercialno
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Commercialno)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 9 the text is Update Clients set [Commercialno]=@Commercialno
                    ' where Serial=9.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' A Nothing value makes the command fail with a parameter-not-supplied
                        ' error, and the setter throws.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Commercialno")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached Commercialno changes only when serial 9 is the cached client in
                    ' that example.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Commercialno = value
                End If
            End Set
        End Property
#End Region

#Region "   Email Getter & Setter   "
        ''' <summary>
        ''' Email follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Email(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                 Optional ByVal UpdateInternalObj As Boolean = True, _
                                 Optional ByVal DBTrans As SqlTransaction = Nothing) As String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Email
                Else
                    ' A missing row returns Email as "".
                    Return CheckLoaded(LoadItem(Serial), Serial).Email
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Email)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 9 the text is Update Clients set [Email]=@Email where Serial=9.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The address text is not checked for format here. It is stored as given.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Email")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache update comes last, so a thrown write leaves the cached email
                    ' unchanged.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Email = value
                End If
            End Set
        End Property
#End Region

#Region "   Freedays Getter & Setter   "
        ''' <summary>
        ''' Freedays follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Freedays(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                    Optional ByVal UpdateInternalObj As Boolean = True, _
                                    Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Freedays
                Else
                    ' A missing row returns Freedays 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Freedays
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Freedays)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 15 the text is Update Clients set [Freedays]=@Freedays where
                    ' Serial=15.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Freedays is sent as an int parameter. Negative values are not rejected
                        ' here.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Freedays")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached Freedays follows the same rule as the other setters.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Freedays = value
                End If
            End Set
        End Property
#End Region

#Region "   Code Getter & Setter   "
        ''' <summary>
        ''' Code follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                Optional ByVal UpdateInternalObj As Boolean = True, _
                                Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Code
                Else
                    ' A missing row returns Code 0, which matches the default of an unset code.
                    Return CheckLoaded(LoadItem(Serial), Serial).Code
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Code)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 15 the text is Update Clients set [Code]=@Code where Serial=15.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Code is sent as an int parameter. Nothing here checks it for duplicates.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Code")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached Code changes only if serial 15 is the cached client.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
                End If
            End Set
        End Property
#End Region

#Region "   Paymenttype Getter & Setter   "
        ''' <summary>
        ''' Paymenttype follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Paymenttype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                       Optional ByVal UpdateInternalObj As Boolean = True, _
                                       Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Paymenttype
                Else
                    ' A missing row returns Paymenttype 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Paymenttype
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Paymenttype)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 6 the text is Update Clients set [Paymenttype]=@Paymenttype where
                    ' Serial=6.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Paymenttype is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Paymenttype")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache takes the new payment type only after the write.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Paymenttype = value
                End If
            End Set
        End Property
#End Region

#Region "   Salesman Getter & Setter   "
        ''' <summary>
        ''' Salesman follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Salesman(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                    Optional ByVal UpdateInternalObj As Boolean = True, _
                                    Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Salesman
                Else
                    ' A missing row returns Salesman 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Salesman
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Salesman)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 6 the text is Update Clients set [Salesman]=@Salesman where
                    ' Serial=6.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Salesman is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Salesman")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached Salesman is refreshed under the same serial test.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Salesman = value
                End If
            End Set
        End Property
#End Region

#Region "   Allowcoin Getter & Setter   "
        ''' <summary>
        ''' Allowcoin follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Allowcoin(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                     Optional ByVal UpdateInternalObj As Boolean = True, _
                                     Optional ByVal DBTrans As SqlTransaction = Nothing) _
            As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Allowcoin
                Else
                    ' A missing row returns Allowcoin 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Allowcoin
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Allowcoin)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 2 the text is Update Clients set [Allowcoin]=@Allowcoin where
                    ' Serial=2.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Allowcoin is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Allowcoin")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache update follows the write, as in the other setters.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Allowcoin = value
                End If
            End Set
        End Property
#End Region

#Region "   Servernow Getter & Setter   "
        ''' <summary>
        ''' Servernow is written only through this setter; SaveData and GetObject-based saves never
        ''' include it. Otherwise it follows the same rules as Name.
        ''' </summary>
        Overloads Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                     Optional ByVal UpdateInternalObj As Boolean = True, _
                                     Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Servernow
                Else
                    ' A missing row returns Date's default value, because LoadItem leaves
                    ' Servernow unset when no row is read.
                    Return CheckLoaded(LoadItem(Serial), Serial).Servernow
                End If
            End Get
            Set(ByVal value As Date)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 2 the text is Update Clients set [Servernow]=@Servernow where
                    ' Serial=2.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' A Date goes to AddWithValue as a SQL datetime parameter. Date's default
                        ' value lies below that type's range, so writing an unset Date fails and
                        ' the setter throws.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Servernow")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache keeps the Date exactly as passed, while the stored value follows
                    ' the column's own precision.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
                End If
            End Set
        End Property
#End Region

#Region "   Scode Getter & Setter   "
        ''' <summary>
        ''' Scode follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                 Optional ByVal UpdateInternalObj As Boolean = True, _
                                 Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.Scode
                Else
                    ' A missing row returns Scode 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).Scode
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.Scode)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 11 the text is Update Clients set [Scode]=@Scode where Serial=11.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' Scode is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.Scode")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached Scode changes only for the cached serial.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
                End If
            End Set
        End Property
#End Region

#Region "   DiffCacheTime Getter & Setter   "
        ''' <summary>
        ''' DiffCacheTime follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property DiffCacheTime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                         Optional ByVal UpdateInternalObj As Boolean = True, _
                                         Optional ByVal DBTrans As SqlTransaction = Nothing) As _
            Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.DiffCacheTime
                Else
                    ' A missing row returns DiffCacheTime 0.
                    Return CheckLoaded(LoadItem(Serial), Serial).DiffCacheTime
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.DiffCacheTime)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 11 the text is Update Clients set [DiffCacheTime]=@DiffCacheTime
                    ' where Serial=11.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' DiffCacheTime is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.DiffCacheTime")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache update follows the same serial test.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.DiffCacheTime = value
                End If
            End Set
        End Property
#End Region

#Region "   ManualCode Getter & Setter   "
        ''' <summary>
        ''' ManualCode follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property ManualCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                       Optional ByVal UpdateInternalObj As Boolean = True, _
                                       Optional ByVal DBTrans As SqlTransaction = Nothing) As _
            String
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.ManualCode
                Else
                    ' A missing row returns ManualCode as "".
                    Return CheckLoaded(LoadItem(Serial), Serial).ManualCode
                End If
            End Get
            Set(ByVal value As String)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.ManualCode)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 13 the text is Update Clients set [ManualCode]=@ManualCode where
                    ' Serial=13.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' ManualCode is a String, so a code such as A-17 is stored as text, unlike
                        ' the integer Code property.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.ManualCode")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cached ManualCode changes only after the write succeeded or was skipped.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.ManualCode = value
                End If
            End Set
        End Property
#End Region

#Region "   MaxAllowedUnpaidChecks Getter & Setter   "
        ''' <summary>
        ''' MaxAllowedUnpaidChecks is a Decimal and follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property MaxAllowedUnpaidChecks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                                  Optional ByVal UpdateInternalObj As Boolean = True, _
                                                  Optional ByVal DBTrans As SqlTransaction = Nothing) As _
            Decimal
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.MaxAllowedUnpaidChecks
                Else
                    ' A missing row returns 0 for this Decimal limit.
                    Return CheckLoaded(LoadItem(Serial), Serial).MaxAllowedUnpaidChecks
                End If
            End Get
            Set(ByVal value As Decimal)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.MaxAllowedUnpaidChecks)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 13 the text is Update Clients set
                    ' [MaxAllowedUnpaidChecks]=@MaxAllowedUnpaidChecks where Serial=13.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The Decimal is sent as a decimal parameter, so a limit of 2500.75 keeps
                        ' its fraction.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.MaxAllowedUnpaidChecks")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' The cache keeps the Decimal exactly as written.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.MaxAllowedUnpaidChecks = value
                End If
            End Set
        End Property
#End Region

#Region "   MaxAllowedChecksCreditDays Getter & Setter   "
        ''' <summary>
        ''' MaxAllowedChecksCreditDays follows the same cache and write rules as Name.
        ''' </summary>
        Overloads Property MaxAllowedChecksCreditDays(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, _
                                                      Optional ByVal UpdateInternalObj As Boolean = True, _
                                                      Optional ByVal DBTrans As SqlTransaction = Nothing) As _
            Integer
            Get
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    Return DataObj.MaxAllowedChecksCreditDays
                Else
                    ' A missing row returns 0 for this Integer limit.
                    Return CheckLoaded(LoadItem(Serial), Serial).MaxAllowedChecksCreditDays
                End If
            End Get
            Set(ByVal value As Integer)
                If UpdateDB Then
                    Dim ColName As String = GetColumnName(EnumColumns.MaxAllowedChecksCreditDays)
                    Dim Str As New System.Text.StringBuilder("Update Clients set ")
                    ' For serial 14 the text is Update Clients set
                    ' [MaxAllowedChecksCreditDays]=@MaxAllowedChecksCreditDays where Serial=14.
                    Str.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                    Dim Cnn As SqlConnection = Nothing
                    Dim Trans_Flag As Boolean = False
                    If IsNothing(DBTrans) Then
                        Cnn = New SqlConnection(ConStr)
                    Else
                        Cnn = DBTrans.Connection
                        Trans_Flag = True
                    End If
                    Using Command As New SqlClient.SqlCommand(Str.ToString, Cnn)
                        Str = Nothing
                        ' The days value is sent as an int parameter.
                        Command.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If Trans_Flag Then
                                Command.Transaction = DBTrans
                            Else
                                Cnn.Open()
                            End If
                            Command.ExecuteNonQuery()
                            If Not Trans_Flag Then
                                Cnn.Close()
                            End If
                        Catch ex As Exception
                            If Trans_Flag Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::Clients.MaxAllowedChecksCreditDays")
                                Throw New Exception(ex.Message, ex)
                            End If
                        Finally
                            If Not Trans_Flag Then
                                Cnn.Dispose()
                            End If
                        End Try
                    End Using
                End If
                If UpdateInternalObj Then
                    ' This is the last column setter, and it updates the cache under the same rule
                    ' as the others.
                    If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.MaxAllowedChecksCreditDays = value
                End If
            End Set
        End Property
#End Region
#End Region

#End Region

#Region "    Functions    "
#Region "   Get Column Name   "
        ''' <summary>
        ''' AllColumns is member 0, so a Criteria or SortColumn column left at Nothing refers to it.
        ''' GetDataTable scans these names for Serial when no sort columns are given.
        ''' </summary>
        Enum EnumColumns
            ''' <summary>
            ''' Value 0. GetColumnName maps it to "", and GetDataTable writes it as *.
            ''' </summary>
            AllColumns
            Name
            ''' <summary>
            ''' Value 2. Every query built in this class excludes rows whose Serial is 0.
            ''' </summary>
            Serial
            Phone
            Fax
            Mobile
            Address
            Person
            Climit
            Status
            City
            Area
            Ctype_
            Branch
            Taxesno
            Commercialno
            Email
            Freedays
            Code
            Paymenttype
            Salesman
            Allowcoin
            Servernow
            Scode
            DiffCacheTime
            ManualCode
            MaxAllowedUnpaidChecks
            MaxAllowedChecksCreditDays
            ''' <summary>
            ''' Value 28, the last member. It maps to "" and makes Getfilters write no column for a
            ''' criterion.
            ''' </summary>
            NoColumnName
        End Enum

        ''' <summary>
        ''' Maps each member to its column name; Ctype_ maps to "ctype". NoColumnName and AllColumns
        ''' map to "", so callers that can receive them write * or nothing instead. A member added
        ''' later without its own case falls back to its enum name.
        ''' </summary>
        Function GetColumnName(ByVal Col As EnumColumns) As String
            ' The returned name is placed into SQL text, bracketed in some statements and bare in
            ' others, so each returned name must be a real column of the Clients table.
            Select Case Col
                Case EnumColumns.Name
                    Return "Name"
                Case EnumColumns.Serial
                    Return "Serial"
                Case EnumColumns.Phone
                    Return "Phone"
                Case EnumColumns.Fax
                    Return "Fax"
                Case EnumColumns.Mobile
                    Return "Mobile"
                Case EnumColumns.Address
                    Return "Address"
                Case EnumColumns.Person
                    Return "Person"
                Case EnumColumns.Climit
                    Return "Climit"
                Case EnumColumns.Status
                    Return "Status"
                Case EnumColumns.City
                    Return "City"
                Case EnumColumns.Area
                    Return "Area"
                Case EnumColumns.Ctype_
                    ' This is the only member whose column name differs from its enum name: the
                    ' trailing underscore is dropped and the name is lowercase.
                    Return "ctype"
                Case EnumColumns.Branch
                    Return "Branch"
                Case EnumColumns.Taxesno
                    Return "Taxesno"
                Case EnumColumns.Commercialno
                    Return "Commercialno"
                Case EnumColumns.Email
                    Return "Email"
                Case EnumColumns.Freedays
                    Return "Freedays"
                Case EnumColumns.Code
                    Return "Code"
                Case EnumColumns.Paymenttype
                    Return "Paymenttype"
                Case EnumColumns.Salesman
                    Return "Salesman"
                Case EnumColumns.Allowcoin
                    Return "Allowcoin"
                Case EnumColumns.Servernow
                    Return "Servernow"
                Case EnumColumns.Scode
                    Return "Scode"
                Case EnumColumns.DiffCacheTime
                    Return "DiffCacheTime"
                Case EnumColumns.ManualCode
                    Return "ManualCode"
                Case EnumColumns.MaxAllowedUnpaidChecks
                    Return "MaxAllowedUnpaidChecks"
                Case EnumColumns.MaxAllowedChecksCreditDays
                    Return "MaxAllowedChecksCreditDays"

                Case EnumColumns.NoColumnName, EnumColumns.AllColumns
                    Return ""
                Case Else
                    ' Every current member has a case, so this branch is reached only for an
                    ' integer cast to EnumColumns outside 0 to 28. ToString then prints that
                    ' number.
                    Return Col.ToString
            End Select
        End Function
#End Region

#Region "   Get Sort Query   "
        ''' <summary>
        ''' Returns "" when there are no sort columns and no random ordering. For A descending, B
        ''' ascending and RandomResults it returns " order by [A] desc,[B],newid()". Random ordering
        ''' alone gives " order by newid() ".
        ''' </summary>
        Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), _
                                      Optional ByVal RandomResults As Boolean = False) As String
            Dim sb As New System.Text.StringBuilder()
            With sb
                If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each Col As SortColumn In SortCols
                        ' IIf returns an Object, so Append writes " desc" or nothing through its
                        ' ToString. Sort columns Name descending and City give [Name] desc,[City]
                        ' before the trailing comma is removed.
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Removes the comma after the last sort column.
                    .Remove(.Length - 1, 1)
                End If
                If RandomResults Then
                    ' A non-empty builder here means sort columns were written, so newid() is
                    ' added as the last ordering key.
                    If sb.Length > 0 Then
                        .Append(",").Append("newid()")
                    Else
                        ' With random ordering alone, the clause keeps a trailing space.
                        .Append(" order by newid() ")
                    End If
                End If
            End With
            Return sb.ToString
        End Function
#End Region

#Region "   Get Filters   "

#Region "   Main Function To Get Filters   "
        ''' <summary>
        ''' Builds the text that follows "where Serial&lt;&gt;0". Each Criteria writes, in this
        ''' order: its and/or connector, an optional "(", the column and operation, the value, and
        ''' an optional ")". Text, range and other values go into PList as parameters. Integers and
        ''' lists are written into the SQL as literals. Nothing Filters gives an empty string.
        ''' </summary>
        Private Function Getfilters(ByVal Filters As List(Of Criteria), _
                                    ByRef PList As List(Of SqlParameter)) As String
            Dim sb As New System.Text.StringBuilder()
            Dim KeyValueTmp As String
            If Not IsNothing(Filters) Then
                ' Names are tracked per call, so each query starts again from the bare column
                ' name.
                Dim ParametersNames As New List(Of String)
                KeyValueTmp = ""
                Dim Continue_Flag As Boolean
                With sb
                    Continue_Flag = True
                    For Each Filter As Criteria In Filters
                        ' Reset for every criterion, so only a disabled range skips its own
                        ' criterion.
                        Continue_Flag = True
                        ' A disabled RangeInfo skips the whole criterion, including its connector
                        ' and any bracket it carries. A disabled range therefore should not be the
                        ' criterion that opens or closes a group.
                        If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                            Continue_Flag = CType(Filter.KeyValue, RangeInfo).Enable
                        End If
                        If Continue_Flag Then
                            Select Case Filter.ConditionType
                                Case EnumCondition_And_Or.And_
                                    .Append(" and ")
                                Case EnumCondition_And_Or.OR_
                                    .Append(" or ")
                                ' Empty_ writes no connector, so the criterion's text joins
                                ' directly onto what precedes it.
                                Case EnumCondition_And_Or.Empty_
                            End Select
                            ' Grouping example: a Name criterion with And_ and OpenBracket, then a
                            ' Phone criterion with OR_ and CloseBracket, writes " and (Name... or
                            ' Phone...)".
                            Select Case Filter.Position
                                Case EnumConditionPosition.OpenBracket
                                    .Append("(")
                            End Select
                            Select Case Filter.Operation
                                Case EnumOperation.Contains
                                    ' For Contains the operation text comes first, followed by
                                    ' "(", the column, ", ", the value and ")". This gives a
                                    ' function-call form around the column and the search text.
                                    .Append(GetOperation(Filter.Operation)).Append("(")
                            End Select
                            Select Case Filter.ColName
                                ' With NoColumnName no column is written, only the operation and
                                ' the value.
                                Case EnumColumns.NoColumnName
                                Case Else
                                    ' The column is written bare, without brackets, using
                                    ' GetColumnName's name.
                                    .Append(GetColumnName(Filter.ColName))
                            End Select
                            Select Case Filter.Operation
                                Case EnumOperation.Contains
                                    .Append(", ")
                                ' NO_Operation writes nothing between the column and the value.
                                Case EnumOperation.NO_Operation
                                Case Else
                                    ' For other operations the text from GetOperation sits between
                                    ' the column and the value.
                                    .Append(GetOperation(Filter.Operation))
                            End Select
                            Select Case Filter.DataType
                                Case EnumDataType.Txt
                                    ' Parameter names come from the column name and are unique
                                    ' only within this call. Two Name filters give @Name and
                                    ' @Name1.
                                    KeyValueTmp = GetSqlParameterName(ParametersNames, GetColumnName(Filter.ColName))
                                    Select Case Filter.Operation
                                        Case EnumOperation.Contains
                                            ' Contains text first goes through GetSearchQuery,
                                            ' which joins its words according to the criterion's
                                            ' ContainsType.
                                            PList.Add(New SqlClient.SqlParameter("@" & KeyValueTmp, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                        Case Else
                                            ' The value's ToString is sent as a string parameter,
                                            ' so a number given with Txt reaches SQL Server as
                                            ' text.
                                            PList.Add(New SqlClient.SqlParameter("@" & KeyValueTmp, Filter.KeyValue.ToString))
                                    End Select
                                    ' A Like value is wrapped in '%' literals. For a Name filter with
                                    ' value ab, the SQL ends in '%'+@Name+'%' and @Name holds ab.
                                    If Filter.Operation = EnumOperation.Like_ Then .Append("'%'+@").Append(KeyValueTmp).Append("+'%'") Else .Append("@").Append(KeyValueTmp)
                                Case EnumDataType.ListOfInteger
                                    ' The list's text goes straight into the SQL as
                                    ' GetSerialsStrFromList produces it, with no parameter.
                                    .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                                Case EnumDataType.Int
                                    ' A DBNull key value is written as the literal null. Any other
                                    ' value must convert with CInt, or building the query fails.
                                    If IsDBNull(Filter.KeyValue) Then
                                        .Append("null")
                                    Else
                                        ' For KeyValue 5 the literal 5 is written. A string such
                                        ' as "7" also passes CInt, while "abc" throws while the
                                        ' query is being built.
                                        .Append(CInt(Filter.KeyValue))
                                    End If
                                Case EnumDataType.RangeValues
                                    If Continue_Flag Then
                                        With CType(Filter.KeyValue, RangeInfo)
                                            ' Range bounds are parameters joined by " And ". A
                                            ' Climit range gives "@Climit And @Climit1", so the
                                            ' operation written before them has to accept that
                                            ' form.
                                            KeyValueTmp = GetSqlParameterName(ParametersNames, GetColumnName(Filter.ColName))
                                            PList.Add(New SqlClient.SqlParameter("@" & KeyValueTmp, .FromValue))
                                            sb.Append("@").Append(KeyValueTmp).Append(" And @")
                                            KeyValueTmp = GetSqlParameterName(ParametersNames, GetColumnName(Filter.ColName))
                                            PList.Add(New SqlClient.SqlParameter("@" & KeyValueTmp, .ToValue))
                                            sb.Append(KeyValueTmp)
                                        End With
                                    End If
                                ' No_DATA writes no value, so the criterion consists of its column
                                ' and operation text only.
                                Case EnumDataType.No_DATA
                                Case Else
                                    ' Any other data type goes into PList as a parameter.
                                    KeyValueTmp = GetSqlParameterName(ParametersNames, GetColumnName(Filter.ColName))
                                    ' This covers data types without a case of their own. KeyValue
                                    ' goes to the parameter unchanged, so its .NET type sets the
                                    ' SQL type.
                                    PList.Add(New SqlClient.SqlParameter("@" & KeyValueTmp, Filter.KeyValue))
                                    .Append("@").Append(KeyValueTmp)
                            End Select
                            Select Case Filter.Operation
                                Case EnumOperation.Contains
                                    ' Closes the parenthesis opened after the Contains operation
                                    ' text.
                                    .Append(")")
                            End Select
                            Select Case Filter.Position
                                Case EnumConditionPosition.CloseBracket
                                    ' Closes a group. Openings and closings must balance across
                                    ' the list, because nothing here counts them.
                                    .Append(")")
                            End Select
                        End If
                    Next
                End With
            End If
            Return sb.ToString
        End Function
#End Region

#Region "   Get Sql Parameter Name   "
        ''' <summary>
        ''' Returns ColName if it is not yet used; otherwise it appends "1" until the name is free.
        ''' The returned name is recorded. Three calls for Name give Name, Name1 and Name11.
        ''' </summary>
        Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
            Dim RetStr As String = ColName
            ' Each clash recurses with one more "1", so a fourth Name filter tries Name, Name1 and
            ' Name11 before settling on Name111.
            If ParamsNames.Contains(ColName) Then
                RetStr = GetSqlParameterName(ParamsNames, ColName & "1")
            Else
                ' Only the name finally returned is recorded. The names it passed over were
                ' already in the list.
                ParamsNames.Add(ColName)
            End If
            Return RetStr
        End Function
#End Region

#Region "   Get Search Query   "
        ''' <summary>
        ''' Splits on spaces and rejoins the words for a word search. Outside double quotes,
        ''' words are joined with " And " or " Or " according to ContainsType. Inside a quoted
        ''' phrase they are joined with " near ". With Empty_, words outside quotes are joined with
        ''' nothing, so red car becomes redcar.
        ''' </summary>
        Private Function GetSearchQuery(ByVal Str As String, _
                                        Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) _
            As _
            String
            Dim sb As New System.Text.StringBuilder()
            ' The empty words of consecutive spaces are dropped, so the input a  b (two spaces)
            ' becomes "a And b".
            Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
            Dim i As Integer = 0
            Dim Is_Between_Quat As Boolean = False
            With sb
                ' With OR_ the input red car gives red Or car. An empty or all-space input yields
                ' no words and returns "".
                For i = 0 To Words.Length - 1
                    If i <> 0 Then
                        ' Worked example with And_: the input "red car" blue splits into the words
                        ' "red, car" and blue. "red opens the phrase, car" is joined to it with "
                        ' near " and closes the phrase, and blue follows with " And ". The result
                        ' is "red near car" And blue.
                        If Is_Between_Quat Then
                            ' A word that is only a quote mark gets no " near " on either side.
                            ' The words ", red, car, " therefore come out as "red near car".
                            If Not (Words(i - 1) = CStr(Chr(34)) Or Words(i) = CStr(Chr(34))) Then
                                .Append(" near ")
                            End If
                        Else
                            Select Case ContainsType
                                Case EnumCondition_And_Or.And_
                                    .Append(" And ")
                                Case EnumCondition_And_Or.OR_
                                    .Append(" Or ")
                            End Select
                        End If
                    End If
                    ' A word with an odd number of quote marks toggles the phrase state. A single
                    ' word with quotes at both ends therefore leaves it as it was.
                    If (Words(i).Length - Words(i).Replace(CStr(Chr(34)), "").Length) Mod 2 = 1 Then
                        ' IIf flips the flag, so the state alternates on each word that carries an
                        ' odd count of quote marks.
                        Is_Between_Quat = IIf(Is_Between_Quat, False, True)
                    End If
                    ' Words are appended unchanged, quote marks included, so the phrase quoting
                    ' survives into the search text.
                    sb.Append(Words(i))
                Next
            End With
            Return sb.ToString
        End Function
#End Region

#Region "   Strip Noise Words   "
        ''' <summary>
        ''' Removes common English words, single letters and single digits as whole words, ignoring
        ''' case. It then collapses runs of whitespace and trims the result. The Big Car 5 becomes
        ''' Big Car. A Nothing input makes Regex.Replace throw.
        ''' </summary>
        Function StripNoiseWords(ByVal s As String) As String
            ' The optional \s? on each side lets a match also take one neighbouring space along
            ' with the word. Matching is on whole words only, because of the \b boundaries.
            Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|" &
                                       "be|$|because|been|before|being|between|both|but|by|came|can|come|could|" &
                                       "did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|" &
                                       "himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|" &
                                       "most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|" &
                                       "same|see|should|since|so|some|still|such|take|than|that|the|their|them|" &
                                       "then|there|these|they|this|those|through|to|too|under|up|use|very|want|" &
                                       "was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|" &
                                       "your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

            ' Each match is replaced by one space so neighbouring words do not run together. The
            ' next line then squeezes the repeated spaces.
            Dim s2 As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ",
                                                                             System.Text.RegularExpressions.RegexOptions.
                                                                                 IgnoreCase)
            ' Collapses any run of whitespace, tabs and line breaks included, into a single space.
            s2 = System.Text.RegularExpressions.Regex.Replace(s2, "\s+", " ")
            ' Trim removes the space a match may have left at either end, so "the car" gives
            ' "car".
            Return s2.Trim
        End Function
#End Region
#End Region

#End Region

#Region "    IDisposable Support    "
        ''' <summary>
        ''' Connections are never held between calls, so disposing only drops the cached client. A
        ''' second call changes nothing.
        ''' </summary>
        Protected Overridable Sub Dispose(ByVal disposing As Boolean)
            If Not disposedValue Then
                ' Dropping the cached client is the only cleanup, because no connection, command
                ' or reader outlives a call.
                DataObj = Nothing
            End If
            disposedValue = True
        End Sub

        Public Sub Dispose() Implements IDisposable.Dispose
            ' The public Dispose passes True. The disposing argument does not change what
            ' Dispose(Boolean) does.
            Dispose(True)
            GC.SuppressFinalize(Me)
        End Sub
#End Region

#Region "    Data Class    "
        ''' <summary>
        ''' One Clients row. Strings start as "" so unread text fields are never Nothing. Servernow
        ''' keeps Date's default when its column is not read.
        ''' </summary>
        Class clientinfo
            Public Name As String = "" 'اسم العميل            
            ''' <summary>
            ''' Serial 0 marks an object that was not filled from a row, which is what LoadItem
            ''' returns for a missing client.
            ''' </summary>
            Public Serial As Integer 'كود العميل            
            Public Phone As String = "" 'تليفون            
            Public Fax As String = "" 'فاكس            
            Public Mobile As String = "" 'موبيل            
            Public Address As String = "" 'العنوان            
            Public Person As String = "" 'الشخص المسئول            
            ''' <summary>
            ''' Decimal fields start at 0, like the Integer fields, so a column that was not read
            ''' looks the same as a stored zero.
            ''' </summary>
            Public Climit As Decimal 'الحد الائتماني  
            Public Status As Integer 'حالةا لعميل  
            Public City As Integer 'المدينة  
            Public Area As Integer 'المنطقة  
            Public Ctype_ As Integer 'Client Type 
            Public Branch As Integer 'الفرع  
            Public Taxesno As String = "" 'الرقم الضريبي  
            Public Commercialno As String = "" 'السجل التجاري  
            Public Email As String = "" 'البريد الالكتروني  
            Public Freedays As Integer 'عدد أيام السماح  
            Public Code As Integer 'كود العميل  
            Public Paymenttype As Integer 'نوع الدفع المعتاد  
            Public Salesman As Integer 'المندوب  
            Public Allowcoin As Integer 'نقطة  
            Public Servernow As Date 'Server's current date & time  
            Public Scode As Integer 'كود المرجع  
            Public DiffCacheTime As Integer 'زمن اختلاف الكاش  
            Public ManualCode As String = "" 'كود يدوي يربط محلياً لدى الشاشات  
            Public MaxAllowedUnpaidChecks As Decimal 'الاجمالي المسموح للشيكات الغير مسدده  
            Public MaxAllowedChecksCreditDays As Integer 'الفترة المسموحة للشيكات  
        End Class
#End Region

#Region "  Criteria  "
        ''' <summary>
        ''' One filter condition for Getfilters. Fields left at Nothing hold the zero member of
        ''' their enum. The full constructor defaults to an And_ connector, no brackets and And_
        ''' joining for Contains words.
        ''' </summary>
        Class Criteria
            ''' <summary>
            ''' Left at Nothing it is AllColumns, which GetColumnName maps to "", so no column name
            ''' is written for the criterion.
            ''' </summary>
            Public ColName As EnumColumns = Nothing
            Public DataType As EnumDataType = Nothing
            ''' <summary>
            ''' KeyValue is read by data type: Txt with ToString, Int with CInt or as DBNull,
            ''' RangeValues as a RangeInfo and ListOfInteger as a List(Of Integer). A value of
            ''' another type fails while the SQL is built.
            ''' </summary>
            Public KeyValue As Object = New Object
            Public Operation As EnumOperation = Nothing
            Public ConditionType As EnumCondition_And_Or = Nothing
            Public Position As EnumConditionPosition = Nothing
            ''' <summary>
            ''' This field has no initializer, so the parameterless constructor leaves it at its
            ''' enum's zero member, like the fields set to Nothing.
            ''' </summary>
            Public ContainsType As EnumCondition_And_Or
            ''' <summary>
            ''' Leaves every field at its initial value, so the caller assigns the fields it needs
            ''' one by one.
            ''' </summary>
            Public Sub New()
            End Sub

            ''' <summary>
            ''' New Criteria(EnumColumns.City, EnumDataType.Int, 5, op) appends " and ", then City,
            ''' the operation text and the literal 5.
            ''' </summary>
            Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, _
                           ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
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
#End Region

#Region "  Sort Column  "
        ''' <summary>
        ''' One ORDER BY entry. The column name is written in brackets, and IsDesc adds desc.
        ''' </summary>
        Class SortColumn
            Public Column As EnumColumns = Nothing
            Public IsDesc As Boolean = False

            ''' <summary>
            ''' New SortColumn(EnumColumns.Name, True) makes GetSortQuery write [Name] desc.
            ''' </summary>
            Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
                Column = Col
                IsDesc = IsDescending
            End Sub
        End Class
#End Region

#Region "   Columns Data   "
        ''' <summary>
        ''' One column and value for UpdateData. Value goes to AddWithValue, so use DBNull.Value for
        ''' NULL; a parameter whose value is Nothing counts as not supplied.
        ''' </summary>
        Class ColumnsData
            Public Column As EnumColumns
            Public Value As Object
            Sub New()
            End Sub
            Sub New(Column_ As EnumColumns, Value_ As Object)
                Column = Column_
                Value = Value_
            End Sub
        End Class
#End Region

#Region "    Free Set Methods    "
#Region "   Client Balances   "
        ''' <summary>
        ''' Shared. Reads one client's balance on an integer date through ReportsDB. It returns 0
        ''' both when no row comes back and on any error, so 0 does not distinguish a zero balance
        ''' from a failure.
        ''' </summary>
        Public Shared Function GetClientBalance_OnDate(ByVal _Client As Integer, ByVal _OnDate As Integer) As Decimal
            Dim Balance As Decimal
            Try
                ' Only the client and the date vary. The other arguments are fixed zeros, an empty
                ' string and False, exactly as given here.
                Dim BalancesTbl As DataTable = ReportsDB.GetClientsBalances(0, 0, 0, _OnDate, 0, 0, "", _Client, False)
                If BalancesTbl.Rows.Count > 0 Then
                    With BalancesTbl.Rows(0)
                        ' Val reads the leading number in the value's text, always with a period
                        ' as the decimal separator, and returns a Double that CDec converts. A
                        ' balance of 1250.75 comes back as 1250.75.
                        Balance = CDec(Val(.Item("balance")))
                    End With
                Else
                    ' Thrown only to reach the catch below, which logs it and returns 0.
                    Throw New Exception("Error At Retreiving Client Balances  MC_Shared.ReportsDB.GetClientBalance_OnDate(_ClientSerial:=_Client , _OnDate as Integer) , ClientID = " & _Client)
                End If
                BalancesTbl = Nothing
            Catch ex As Exception
                LogError(ex, " :: @Clients_DAO.partial.GetClientBalance_OnDate")
                ' Reset here, so a value assigned before the failure is not returned.
                Balance = 0
            End Try
            Return Balance
        End Function

        ''' <summary>
        ''' Shared. When the setup key exists, the balance includes rejected and under-collection
        ''' amounts: balance 1000, rejected 200 and under collection 300 give 1500. Otherwise it is
        ''' the plain current balance. It returns 0 on a missing row or any error.
        ''' </summary>
        Public Shared Function GetClientEffective_CurrentBalance(ByVal _Client As Integer) As Decimal
            Dim Balance As Decimal
            Try
                ' When SoftexSetupKeys.IfExists returns True for this key, the actual-balances
                ' report is used. Otherwise the ordinary balances report is used.
                If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.CalculateSalesCreditLimitOverActualBalances_Pending_Recievables_Included) Then
                    ' Only the client argument varies. The other arguments are fixed zeros.
                    Dim ActualBalancesTbl As DataTable = ReportsDB.GetClientsActualBalances(0, 0, 0, 0, 0, _Client)
                    If ActualBalancesTbl.Rows.Count > 0 Then
                        With ActualBalancesTbl.Rows(0)
                            ' Val turns each column into a Double, so the three parts are summed
                            ' as Double before CDec.
                            Balance = CDec(Val(.Item("balance")) + Val(.Item("rejected")) + Val(.Item("undercollection")))
                        End With
                    Else
                        Throw New Exception("Error At Retreiving Client Balances MC_Shared.ReportsDB.GetClientsActualBalances(ClientID:=_Client) , ClientID = " & _Client)
                    End If
                    ActualBalancesTbl = Nothing
                Else
                    ' The same call as in GetClientBalance_OnDate, but with the date argument also
                    ' 0.
                    Dim BalancesTbl As DataTable = ReportsDB.GetClientsBalances(0, 0, 0, 0, 0, 0, "", _Client, False)
                    If BalancesTbl.Rows.Count > 0 Then
                        With BalancesTbl.Rows(0)
                            Balance = CDec(Val(.Item("balance")))
                        End With
                    Else
                        Throw New Exception("Error At Retreiving Client Balances  MC_Shared.ReportsDB.GetClientsBalances(_ClientSerial:=_Client) , ClientID = " & _Client)
                    End If
                    BalancesTbl = Nothing
                End If
            Catch ex As Exception
                LogError(ex, " :: @Clients_DAO.partial.GetClientEffective_CurrentBalance")
                ' As in GetClientBalance_OnDate, a failure and a true zero balance both return 0.
                Balance = 0
            End Try
            Return Balance
        End Function
#End Region

#Region "   Different Items Count Sold   "
        ''' <summary>
        ''' Counts the distinct item codes in the itemmoves rows of the client's sales documents dated
        ''' from _FromDate to _ToDate inclusive. Errors are logged and give 0.
        ''' </summary>
        Public Function GetDifferentItemsCountSold_NoExceptionHandling(ByVal _ClientCode As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer) As Integer
            Using Cnn As New SqlConnection(ConStr)
                Try
                    Dim ItemsCount As Integer = 0
                    ' The subquery picks the client's sales documents in the date range, and the
                    ' outer count ignores repeats, so an item sold on ten invoices counts once.
                    Using Command As New SqlCommand("select COUNT(distinct itemcode) from itemmoves where document in (select document from cmoves where movecode=@movecode and client=@client and movedate between @startx and @endx)", Cnn)
                        With Command.Parameters
                            .AddWithValue("@client", _ClientCode)
                            .AddWithValue("@startx", _FromDate)
                            .AddWithValue("@endx", _ToDate)
                            ' The enum member's underlying integer is sent as the parameter value.
                            .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.SalesDocument)
                        End With
                        Cnn.Open()
                        ' COUNT always returns one row, so ExecuteScalar never yields Nothing
                        ' here.
                        ItemsCount = CInt(Command.ExecuteScalar())
                        Cnn.Close()
                    End Using
                    ' Returning inside the Using still disposes the command and the connection.
                    Return ItemsCount
                Catch ex As Exception
                    LogError(ex, " :: Clients_DAO :Partial.GetDifferentItemsCountSold_NoExceptionHandling")
                    Return 0
                End Try
            End Using
        End Function
#End Region

#Region "   Account Stats Sales Dates Summary   "
        ''' <summary>
        ''' Fields hold 0 when their query finds no rows. The dates are the integer values stored in
        ''' movedate and paydate.
        ''' </summary>
        Class AccountStatsDates_DataObj
            Public FirstSaleDate As Integer
            Public FirstPaymentDate As Integer
            Public LastSaleDate As Integer
            Public LastPaymentDate As Integer
            Public SalesDocCount As Integer
            Public SalesDocAverage As Decimal
            Public PaymentsCount As Integer
            Public PaymentAverage As Decimal
            Public RejectedChecksCount As Integer
            Public LastRejectedCheckDate As Integer
            Public RejectedChecksTotalValue As Decimal
        End Class

        ''' <summary>
        ''' Runs three summaries for one client on a single connection: sales documents, moves with
        ''' payments, and rejected receivable cheques. When _DateFilter is enabled, its bounds are
        ''' written into each query as integer literals with inclusive between. Any failure returns
        ''' Nothing, and partial results are discarded.
        ''' </summary>
        Public Function GetAccountStats_DatesSummary_WithExceptionHandling(ByVal _DateFilter As DataStructures.ObjRangeFilter, ByVal _ClientCode As Integer, _
                                                                          Optional ByVal _ShowSalesSummary As Boolean = True, _
                                                                          Optional ByVal _ShowPaymentSummary As Boolean = True, _
                                                                          Optional ByVal _ShowRejectedChecksSummary As Boolean = True) As AccountStatsDates_DataObj
            ' Created first, so fields whose query finds nothing keep 0.
            Dim Stats As New AccountStatsDates_DataObj
            Using Cnn As New SqlConnection(ConStr)
                Try
                    ' One connection serves all three queries and is opened once here.
                    Cnn.Open()
                    ' With the filter enabled from 100 to 200, the text gains " and movedate
                    ' between 100 and 200". With it disabled, the query covers all of the client's
                    ' sales documents.
                    Using SalesCommand As New SqlCommand("select MIN(movedate) as firstsale,MAX(movedate) as lastsale,COUNT(*) as doccount ,AVG(invoices) as docaverage from cmoves where client=@client and movecode=@movecode" & _
                                                         IIf(_DateFilter.Enabled, " and movedate between " & Convert.ToInt32(_DateFilter.FromValue) & " and " & Convert.ToInt32(_DateFilter.ToValue), ""), Cnn)
                        With SalesCommand.Parameters
                            .AddWithValue("@movecode", SystemEnums.EnumCmovesCodes.SalesDocument)
                            .AddWithValue("@client", _ClientCode)
                        End With
                        Dim SalesReader As SqlDataReader = SalesCommand.ExecuteReader()
                        ' With no rows, MIN, MAX and AVG return NULL. Checking the count first
                        ' keeps CInt and CDec from receiving DBNull.
                        If SalesReader.Read() AndAlso SalesReader("doccount") > 0 Then
                            With Stats
                                .FirstSaleDate = CInt(SalesReader("firstsale"))
                                .LastSaleDate = CInt(SalesReader("lastsale"))
                                .SalesDocCount = CInt(SalesReader("doccount"))
                                ' This is the average of the invoices column over those moves.
                                ' CDec keeps its fraction.
                                .SalesDocAverage = CDec(SalesReader("docaverage"))
                            End With
                        End If
                        ' Each reader is closed before the next command runs, because one
                        ' connection carries only one open reader at a time unless MARS is
                        ' enabled.
                        SalesReader.Close()
                    End Using
                    ' Payments are any of the client's moves with a non-zero payments value,
                    ' whatever their movecode.
                    Using PaymentsCommand As New SqlCommand("select MIN(movedate) as firstpayment,MAX(movedate) as lastpayment,COUNT(*) as paymentsCount,avg(payments) as paymentsaverage from cmoves where client=@client and payments<>0" & _
                                                            IIf(_DateFilter.Enabled, " and movedate between " & Convert.ToInt32(_DateFilter.FromValue) & " and " & Convert.ToInt32(_DateFilter.ToValue), ""), Cnn)
                        With PaymentsCommand.Parameters
                            .AddWithValue("@client", _ClientCode)
                        End With
                        Dim PaymentsReader As SqlDataReader = PaymentsCommand.ExecuteReader()
                        ' As with sales, the count is checked before MIN, MAX and AVG are read,
                        ' because they are NULL when no move matches.
                        If PaymentsReader.Read() AndAlso PaymentsReader("paymentsCount") > 0 Then
                            With Stats
                                .FirstPaymentDate = CInt(PaymentsReader("firstpayment"))
                                .LastPaymentDate = CInt(PaymentsReader("lastpayment"))
                                .PaymentsCount = CInt(PaymentsReader("paymentsCount"))
                                .PaymentAverage = CDec(PaymentsReader("paymentsaverage"))
                            End With
                        End If
                        PaymentsReader.Close()
                    End Using
                    ' Rejected cheques are found through guardchecks and through guards of type
                    ' Rec_guardin whose sidecode is the client. The date filter here applies to
                    ' paydate, not movedate.
                    Using ChecksCommand As New SqlCommand("select count(*) as checkscount,sum(amount) as totalvalue,max(paydate) as lastrejecteddate from checks where serial in (select distinct [check] from guardchecks where guard in (select serial from guards where gtype=@gtype and movecode=1 and sidecode=@client)) and checktype=@checktype and rejected<>0" & _
                                                          IIf(_DateFilter.Enabled, " and paydate between " & Convert.ToInt32(_DateFilter.FromValue) & " and " & Convert.ToInt32(_DateFilter.ToValue), ""), Cnn)
                        With ChecksCommand.Parameters
                            .AddWithValue("@client", _ClientCode)
                            .AddWithValue("@gtype", SystemEnums.EnumGuardTypes.Rec_guardin)
                            .AddWithValue("@checktype", SystemEnums.EnumCheckType.Recievable)
                        End With
                        Dim ChecksReader As SqlDataReader = ChecksCommand.ExecuteReader()
                        ' SUM and MAX are NULL when no cheque matches, so the count test comes
                        ' first.
                        If ChecksReader.Read() AndAlso ChecksReader("checkscount") > 0 Then
                            With Stats
                                .RejectedChecksCount = CInt(ChecksReader("checkscount"))
                                .LastRejectedCheckDate = CInt(ChecksReader("lastrejecteddate"))
                                .RejectedChecksTotalValue = CDec(ChecksReader("totalvalue"))
                            End With
                        End If
                        ChecksReader.Close()
                    End Using
                    ' Closed only on success. On failure the Using still disposes the connection.
                    Cnn.Close()
                Catch ex As Exception
                    LogError(ex, "::: @Clients_DAO.GetAccountStats_DatesSummary_WithExceptionHandling")
                    ' Discards the fields already filled, so callers see either a complete result
                    ' or Nothing.
                    Stats = Nothing
                End Try
            End Using
            Return Stats
        End Function

#End Region

#Region "   Client Payment Analysis   "
        ''' <summary>
        ''' Payment totals for one client, split by kind.
        ''' </summary>
        Class ClientPaymentAnalysis_DataObj
            Public CashPayment As Decimal
            Public OtherPayments As Decimal
            Public RecievablesPayments As Decimal

        End Class

        ''' <summary>
        ''' Sums payments per movecode for the client between the dates and sorts them into three
        ''' totals. CashPayment goes to CashPayment, ChecksPayments to RecievablesPayments, and
        ''' every other movecode to OtherPayments. Rows of 500 cash, 300 cheques and 200 other give
        ''' 500, 300 and 200. No payments gives all zeros, and an error gives Nothing.
        ''' </summary>
        Public Function GetClientPaymentsAnalysis_WithExceptionHandling(ByVal _ClientCode As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer) As ClientPaymentAnalysis_DataObj
            Try
                Dim Analysis As New ClientPaymentAnalysis_DataObj
                Using PaymentsTbl As New DataTable("d")
                    ' An adapter built from a connection string opens and closes its own
                    ' connection during Fill.
                    Using Adapter As New SqlDataAdapter("select movecode,sum(payments) as payments from cmoves where client=@client and movedate between @startx and @endx and payments<>0 group by movecode", ConStr)
                        With Adapter.SelectCommand.Parameters
                            .AddWithValue("@startx", _FromDate)
                            .AddWithValue("@endx", _ToDate)
                            .AddWithValue("@client", _ClientCode)
                        End With
                        ' Fill adds one row per movecode because of the GROUP BY.
                        Adapter.Fill(PaymentsTbl)
                    End Using
                    For Each Row As DataRow In PaymentsTbl.Rows
                        With Analysis
                            ' The movecode value is compared with each enum member, and a code
                            ' that is not listed falls to Case Else.
                            Select Case Row("movecode")
                                Case SystemEnums.EnumCmovesCodes.CashPayment
                                    .CashPayment += Row("payments")
                                Case SystemEnums.EnumCmovesCodes.ChecksPayments
                                    .RecievablesPayments += Row("payments")
                                Case Else
                                    ' Several movecodes can add into this total. Two other codes
                                    ' with 120 and 80 give OtherPayments 200.
                                    .OtherPayments += Row("payments")
                            End Select
                        End With
                    Next
                End Using
                ' With no payment rows, all three totals stay 0.
                Return Analysis
            Catch ex As Exception
                LogError(ex, " :: @Clients_DAO_Partial.GetClientPaymentsAnalysis_WithExceptionHandling")
                Return Nothing
            End Try
        End Function

#End Region

#Region "   Invoices Payment Duration   "
        ''' <summary>
        ''' Averages the gap between each invoice's movedate and the latest movedate of a payment
        ''' against it. Only the client's sales and inner-sales invoices dated between the dates
        ''' count, and only those passing dbo.getinvoiceunpaid(Serial)&lt;1 and
        ''' dbo.getinvoicepayment(serial)&lt;&gt;0. ISNULL gives 0 when no invoice qualifies, and
        ''' errors also give 0.
        ''' </summary>
        Public Function GetInvoicesPaymentDurationInDays_WithExceptionHandling(ByVal _ClientCode As Integer, ByVal _FromDate As Integer, ByVal _ToDate As Integer) As Decimal
            Using Cnn As New SqlConnection(ConStr)
                Try
                    Dim Duration As Decimal = 0
                    ' The gap is the difference of the stored integer dates: values 100 and 130
                    ' give 30.
                    Using Command As New SqlCommand("select isnull(AVG(lastpayment-movedate),0) from (select serial,movedate,(select MAX(movedate) from cmoves where document=documents.serial and payments<>0) as lastpayment from documents where dbo.getinvoiceunpaid(Serial)<1 and doctype in (@invoicesdoctype,@innersalesdoctype) and sidecode=@client and movedate between @startx and @endx and dbo.getinvoicepayment(serial)<>0)derivedtbl", Cnn)
                        With Command.Parameters
                            .AddWithValue("@client", _ClientCode)
                            .AddWithValue("@startx", _FromDate)
                            .AddWithValue("@endx", _ToDate)
                            .AddWithValue("@invoicesdoctype", SystemEnums.EnumDocTypes.Sales_Invoice)
                            .AddWithValue("@innersalesdoctype", SystemEnums.EnumDocTypes.Inner_Sales)
                        End With
                        Cnn.Open()
                        ' ISNULL guarantees a value, so CDec never receives DBNull. AVG skips
                        ' invoices whose lastpayment is NULL, which happens when no move for the
                        ' document has a non-zero payment.
                        Duration = CDec(Command.ExecuteScalar())
                        Cnn.Close()
                    End Using
                    Return Duration
                Catch ex As Exception
                    LogError(ex, "Clients_DAO_Partial.GetInvoicesPaymentDurationInDays_WithExceptionHandling")
                    ' An error also gives 0, so a result of 0 covers no qualifying invoice, an
                    ' average gap of zero and a failure alike.
                    Return 0
                End Try
            End Using
        End Function
#End Region
#End Region
    End Class
