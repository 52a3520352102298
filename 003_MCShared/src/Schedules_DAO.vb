' Reads and writes rows of the SQL Server table Schedules. GetObj returns a whole row as a
' Scheduleinfo and also fills a one-row cache; the per-column properties read that cache first and
' their setters keep it in step. GetDataTbl returns lists and paged DataSets, building its WHERE,
' ORDER BY and parameters from Criteria and SortColumn lists through Getfilters, GetSortQuery and
' AddFilterParameter. Writes go through the AddSchedule and DeleteSchedule stored procedures,
' single-column UPDATE statements, or UpdateDataTbl for a whole DataTable. Every write method
' takes an optional SqlTransaction. Without one it opens and closes its own connection; with one
' it runs on that transaction's connection and leaves the commit or rollback to whoever began it.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions


''' <summary>
''' The instance keeps only a connection string, a name and the cached row. Each call opens its own
''' SqlConnection unless a transaction is passed in, so one instance can serve many calls in turn,
''' although all of those calls share the one cache.
''' </summary>
Public Class Schedules_DAO
    Implements IDisposable

    ''' <summary>
    ''' Returned by DeleteItem and by the criteria overload of DeleteSomeItems. Success is returned
    ''' only when the procedure or statement finished and, for DeleteItem, reported "1".
    ''' </summary>
    Public Enum EnumDeleteSchedule
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' The outcome of SaveData. SavedBefore is reported for a SqlException with number 2601, and
    ''' Error_ for any other exception.
    ''' </summary>
    Public Enum Result
        Error_ = 0
        Success = 1
        SavedBefore = 2
    End Enum

    Public Class SaveResult
        Public NewCode As Integer = 0
        Public Result_ As Result = Result.Success
        Public ErrTxt As String = ""

        ''' <summary>
        ''' Sets all three fields in one call, so every exit path of SaveData leaves a result whose
        ''' code, outcome and text belong together.
        ''' </summary>
        Friend Sub Finish(ByVal _NewCode As Integer, ByVal _Result As Result, ByVal ErrorTxt As String)
            Me.NewCode = _NewCode
            Me.Result_ = _Result
            Me.ErrTxt = ErrorTxt
        End Sub
    End Class

    ''' <summary>
    ''' Each member maps to a Schedules column name through GetColumnName. NoColumnName maps to an
    ''' empty string, so a Criteria can write an operator and value, or only a bracket, with no
    ''' column in front.
    ''' </summary>
    Public Enum EnumColumns
        Serial = 0
        Worker = 1
        Fromtime = 2
        Totime = 3
        Movedate = 4
        Itemcode = 5
        Movetext = 6
        Scode = 7
        Servernow = 8
        Client = 9
        ScheduleType = 10
        SalesMan = 11
        Branch = 12
        Resource = 13
        Status = 14
        OperationRemarks = 15
        NoColumnName = 16
    End Enum


    ''' <summary>
    ''' GetOperation turns each member into SQL text. Getfilters writes Contains as a function call
    ''' wrapped around the column rather than between the column and the value. NO_Operation writes
    ''' nothing.
    ''' </summary>
    Public Enum EnumOperation
        Equal = 0
        LessThan = 1
        LessThanAndEqual = 2
        GreaterThan = 3
        GreaterThanAndEqual = 4
        NotEqual = 5
        Like_ = 6
        EqualList = 7
        NotEqualList = 8
        Between = 9
        Contains = 10
        NO_Operation = 11
    End Enum

    Public Enum EnumDataType
        Int = 0
        Dec = 1
        Txt = 2
        Date_ = 3
        Boolean_ = 4
        ListOfInteger = 5
        RangeValues = 6
        No_DATA = 7
    End Enum

    ''' <summary>
    ''' Has two uses. Getfilters writes it as the connector in front of a criterion, where Empty_
    ''' writes none. GetSearchQuery uses it as the word that joins search terms outside a quoted
    ''' phrase.
    ''' </summary>
    Public Enum EnumCondition_And_Or
        And_ = 0
        OR_ = 1
        Empty_ = 2
    End Enum

    ''' <summary>
    ''' OpenBracket writes "(" after the criterion's connector and before its condition, and
    ''' CloseBracket writes ")" after the condition. A group therefore runs from one criterion to a
    ''' later one in the same list.
    ''' </summary>
    Public Enum EnumConditionPosition
        NoBrackets = 0
        OpenBracket = 1
        CloseBracket = 2
    End Enum

    ''' <summary>
    ''' Has two uses. In GetDataTbl it is the RowNumber paging window: Enable turns paging on and
    ''' FromValue and ToValue are converted with CInt. As the value of a RangeValues criterion,
    ''' Enable False drops the whole criterion.
    ''' </summary>
    Public Class RangeInfo
        Public Enable As Boolean = False
        Public FromValue As Object = Nothing
        Public ToValue As Object = Nothing

        Public Sub New()

        End Sub

        Public Sub New(ByVal Enable_ As Boolean, ByVal FromValue_ As Object, ByVal ToValue_ As Object)
            Me.Enable = Enable_
            Me.FromValue = FromValue_
            Me.ToValue = ToValue_
        End Sub
    End Class

    ''' <summary>
    ''' One row of Schedules. A field that is not filled from the database keeps its default: 0 for
    ''' the numbers, an empty string for the three text fields, and DateTime's default for
    ''' Servernow.
    ''' </summary>
    Public Class Scheduleinfo
        Public Serial As Integer
        Public Worker As Integer
        Public Fromtime As Integer
        Public Totime As Integer
        Public Movedate As String = ""
        Public Itemcode As Integer
        Public Movetext As String = ""
        Public Scode As Integer
        Public Servernow As DateTime
        Public Client As Integer
        Public ScheduleType As Integer
        Public SalesMan As Integer
        Public Branch As Integer
        Public Resource As Integer
        Public Status As Integer
        Public OperationRemarks As String = ""
    End Class


    ''' <summary>
    ''' One condition for Getfilters. A field left at Nothing takes its enum's zero member: ColName
    ''' Serial, DataType Int, Operation Equal, ConditionType And_ and Position NoBrackets. Example:
    ''' New Criteria(EnumColumns.Worker, EnumDataType.Int, 5, EnumOperation.Equal) is written as "
    ''' and Worker=5".
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Read only for a Txt criterion whose operation is Contains. There it decides how
        ''' GetSearchQuery joins the words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The optional arguments default to an And_ connector, no bracket and And_ between the
        ''' CONTAINS words. These are the same values the parameterless constructor leaves in place.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' One ORDER BY entry. GetSortQuery writes it as the bracketed column name, followed by " desc"
    ''' when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class


    ''' <summary>
    ''' The single-row cache. GetObj replaces it, and puts Nothing there after a failed read.
    ''' Property getters read it when its Serial matches, setters change it in place, and Dispose
    ''' clears it.
    ''' </summary>
    Private DataObj As Scheduleinfo = Nothing
    ''' <summary>
    ''' Connection string for every connection the class opens itself. A call that is given a
    ''' transaction uses that transaction's connection instead.
    ''' </summary>
    Protected ConStr As String = "", DBName As String = ""

    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        Me.ConStr = _ConStr
        Me.DBName = _DBName
    End Sub

    ''' <summary>
    ''' Reads one row by Serial with a parameterized select * and copies each non-null column into a
    ''' new Scheduleinfo. When no row matches, the object comes back with default values and Serial
    ''' 0, not Nothing. Nothing is returned only when an exception is raised. With UpdateInternalObj
    ''' True the result replaces the cache, including when it is Nothing.
    ''' </summary>
    Public Function GetObj(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As Scheduleinfo

        Dim Obj As New Scheduleinfo
        Using Conn As New SqlConnection(ConStr)
            ' Serial is sent as a parameter, and the column name comes from GetColumnName, so the
            ' query text is the same for every call.
            Using Comm As New SqlCommand("select * from [Schedules] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                Comm.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Conn.Open()
                    ' Only the first matching row is read, and the reader is then closed.
                    Dim oReader As SqlDataReader = Comm.ExecuteReader()
                    ' Serial is set only inside this branch. A found row therefore carries the
                    ' requested Serial and a missing row carries 0, which lets callers tell the
                    ' two apart.
                    If oReader.Read Then
                        Obj.Serial = Serial
                        ' Each column is tested with IsDBNull before it is assigned, because
                        ' converting DBNull to an Integer or String field throws. A NULL column
                        ' leaves the field at its default.
                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Worker))) Then
                            ' The reader returns Object, and the assignment converts it implicitly
                            ' to the field's type. A value that cannot be converted throws and
                            ' sends control to the Catch, so the whole read then returns Nothing.
                            Obj.Worker = oReader.Item(GetColumnName(EnumColumns.Worker))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Fromtime))) Then
                            Obj.Fromtime = oReader.Item(GetColumnName(EnumColumns.Fromtime))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Totime))) Then
                            Obj.Totime = oReader.Item(GetColumnName(EnumColumns.Totime))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Movedate))) Then
                            Obj.Movedate = oReader.Item(GetColumnName(EnumColumns.Movedate))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Itemcode))) Then
                            Obj.Itemcode = oReader.Item(GetColumnName(EnumColumns.Itemcode))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Movetext))) Then
                            Obj.Movetext = oReader.Item(GetColumnName(EnumColumns.Movetext))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Scode))) Then
                            Obj.Scode = oReader.Item(GetColumnName(EnumColumns.Scode))
                        End If

                        ' SaveData sends every other column but not this one. Servernow can be
                        ' written through the Servernow property, or through UpdateDataTbl when it
                        ' is listed in Columns.
                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Servernow))) Then
                            Obj.Servernow = oReader.Item(GetColumnName(EnumColumns.Servernow))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Client))) Then
                            Obj.Client = oReader.Item(GetColumnName(EnumColumns.Client))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.ScheduleType))) Then
                            Obj.ScheduleType = oReader.Item(GetColumnName(EnumColumns.ScheduleType))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.SalesMan))) Then
                            Obj.SalesMan = oReader.Item(GetColumnName(EnumColumns.SalesMan))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Branch))) Then
                            Obj.Branch = oReader.Item(GetColumnName(EnumColumns.Branch))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Resource))) Then
                            Obj.Resource = oReader.Item(GetColumnName(EnumColumns.Resource))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.Status))) Then
                            Obj.Status = oReader.Item(GetColumnName(EnumColumns.Status))
                        End If

                        If Not IsDBNull(oReader.Item(GetColumnName(EnumColumns.OperationRemarks))) Then
                            Obj.OperationRemarks = oReader.Item(GetColumnName(EnumColumns.OperationRemarks))
                        End If

                    End If

                    oReader.Close()
                    oReader = Nothing
                    Conn.Close()
                Catch ex As Exception
                    ' On any exception the caller receives Nothing. With UpdateInternalObj True,
                    ' the cache is set to Nothing as well.
                    LogError(ex, " :: Schedules.GetObj")
                    Obj = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then
            Me.DataObj = Obj
        End If
        Return Obj
    End Function

    ' Loads the record for a property getter and throws when the load fails.
    Private Function LoadCheckedItem(ByVal Serial As Integer) As Scheduleinfo
        Dim Obj As Scheduleinfo = Me.GetObj(Serial)
        ' Only a failed read gives Nothing here. A Serial with no row produces an object of
        ' defaults, so a getter then returns 0 or an empty string rather than throwing.
        If IsNothing(Obj) Then Throw New Exception("Schedules.GetObj failed for Serial " & Serial.ToString())
        Return Obj
    End Function

    ''' <summary>
    ''' Releases only the cached row. No connection is held between calls, so there is nothing else
    ''' to close. A second call finds disposedValue already True and does nothing more.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    Public Function SaveData(ByVal Serial As Integer, ByVal Worker As Integer, ByVal Fromtime As Integer, ByVal Totime As Integer, ByVal Movedate As String, ByVal Itemcode As Integer, ByVal Movetext As String, ByVal Scode As Integer, ByVal Client As Integer, ByVal ScheduleType As Integer, ByVal SalesMan As Integer, ByVal Branch As Integer, ByVal Resource As Integer, ByVal Status As Integer, ByVal OperationRemarks As String, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim SaveRes As New SaveResult
        Dim Conn As SqlConnection = Nothing
        Dim SaveCalledInline As Boolean = False
        ' Without a transaction, a new connection is created, opened, closed and disposed here.
        ' With one, the transaction's connection is borrowed and left open for the caller.
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            SaveCalledInline = True
        End If

        ' The parameter names are built from GetColumnName. Renaming a column there also renames
        ' the procedure parameter it has to match.
        Using Comm As New SqlCommand("AddSchedule", Conn)
            Comm.CommandType = CommandType.StoredProcedure
            With Comm.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Worker), Worker)
                .AddWithValue("@" & GetColumnName(EnumColumns.Fromtime), Fromtime)
                .AddWithValue("@" & GetColumnName(EnumColumns.Totime), Totime)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.ScheduleType), ScheduleType)
                .AddWithValue("@" & GetColumnName(EnumColumns.SalesMan), SalesMan)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Resource), Resource)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.OperationRemarks), OperationRemarks)
                ' Declared as output so the procedure can hand back the identity it assigned. It
                ' is read only when Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If SaveCalledInline Then
                ' A command on a connection with a pending local transaction must carry that
                ' transaction, so it is attached before the command runs.
                Comm.Transaction = DBTrans
            End If
            Try
                If Not SaveCalledInline Then Conn.Open()
                Comm.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Example: saving with Serial 0 when the procedure sets @newcode to 57 returns
                    ' NewCode 57 and Success. Saving with Serial 12 returns NewCode 12 without
                    ' reading the output.
                    Serial = Comm.Parameters.Item("@newcode").Value
                End If
                If Not SaveCalledInline Then Conn.Close()
                SaveRes.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Schedules.SaveData")
                ' Number 2601 is the only SQL error mapped to SavedBefore. As with every failure,
                ' NewCode is 0.
                If ex.Number = 2601 Then
                    SaveRes.Finish(0, Result.SavedBefore, "")
                Else
                    SaveRes.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Schedules.SaveData")
                SaveRes.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created in this call is disposed; a borrowed connection stays
                ' with the owner of the transaction.
                If Not SaveCalledInline Then Conn.Dispose()
            End Try
        End Using
        Return SaveRes
    End Function


    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSchedule
        Dim Conn As SqlConnection = Nothing
        Dim DeleteInline As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            DeleteInline = True
        End If

        Using Comm As New SqlCommand("DeleteSchedule", Conn)
            Comm.CommandType = CommandType.StoredProcedure
            With Comm.Parameters
                ' An output parameter of up to 100 characters, where the procedure writes its
                ' outcome.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' Attaching the transaction and opening the connection are alternatives, because a
                ' borrowed connection is already open.
                If DeleteInline Then
                    Comm.Transaction = DBTrans
                Else
                    Conn.Open()
                End If
                Comm.ExecuteNonQuery()
                If Not DeleteInline Then Conn.Close()
                ' Output parameter values are ready once ExecuteNonQuery returns, so reading them
                ' after Close still works. A NULL output becomes an empty string through ToString
                ' and counts as a failure.
                Dim Res As String = Comm.Parameters.Item("@errtxt").Value.ToString
                If Res = "1" Then
                    Return EnumDeleteSchedule.Success
                Else
                    ' This throw is caught by the Catch below, which passes it to LogError and
                    ' throws again. Inside a transaction the caller therefore gets a plain
                    ' Exception, never Error_.
                    If DeleteInline Then Throw New Exception
                    Return EnumDeleteSchedule.Error_
                End If
            Catch ex As Exception
                LogError(ex, " ::Schedules.Delete Item")
                If DeleteInline Then Throw New Exception
                Return EnumDeleteSchedule.Error_
            Finally
                If Not DeleteInline Then Conn.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Deletes each Serial in turn with DeleteItem, all inside one transaction. That is its own
    ''' transaction when none is given, committed only after every delete succeeded, or else the
    ''' caller's. Returns True on success. An empty list deletes nothing and still returns True
    ''' after committing an empty transaction.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim Conn As SqlConnection = Nothing
        Dim FuncCalledInline As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            FuncCalledInline = True
        End If
        Try
            If Not FuncCalledInline Then
                Conn.Open()
                ' DBTrans is ByRef, so a caller's variable passed as Nothing holds this
                ' transaction during the call. It is set back to Nothing once committed or rolled
                ' back.
                DBTrans = Conn.BeginTransaction
            End If
            For Each Serial As Integer In Serials
                ' DBTrans is never Nothing at this point, so each DeleteItem runs inline and
                ' throws on its first failure instead of returning Error_. Example: for serials 4,
                ' 9 and 11 where 9 fails, the delete of 4 is rolled back and 11 is never tried.
                If Me.DeleteItem(Serial, DBTrans) = EnumDeleteSchedule.Error_ Then Throw New Exception
            Next
            If Not FuncCalledInline Then
                DBTrans.Commit()
                DBTrans = Nothing
                Conn.Close()
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::Schedules.DeleteSomeItems")
            Res = False
            ' A caller's transaction is not rolled back here. The throw hands that choice back to
            ' the caller.
            If FuncCalledInline Then Throw New Exception
            ' Rollback runs only for a transaction this call began. The ByRef DBTrans is then
            ' cleared so the caller's variable does not keep a finished transaction.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Conn.Dispose()
        End Try

        Return Res
    End Function


    ''' <summary>
    ''' Deletes all rows that match the criteria with one DELETE statement. The WHERE always starts
    ''' with Serial&lt;&gt;0 and Getfilters appends the criteria after it. With Nothing or an empty
    ''' list, every row whose Serial is not 0 is removed.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSchedule
        Dim Conn As SqlConnection = Nothing
        Dim DeleteInline As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            DeleteInline = True
        End If
        Dim qry As New System.Text.StringBuilder
        Dim param_list As New List(Of SqlParameter)
        With qry
            .Append("DELETE From Schedules where ")
            ' Serial<>0 gives the WHERE a first term, so each criterion can begin with its " and "
            ' or " or " connector.
            .Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' param_list collects the @fv parameters that Getfilters names in the SQL text. All of
            ' them must reach the command for the statement to run.
            .Append(Getfilters(Filters, param_list))
        End With
        Using Comm As New SqlCommand(qry.ToString, Conn)
            qry = Nothing
            With Comm
                .CommandType = CommandType.Text
                ' A SqlParameter can belong to only one parameter collection. Once these belong to
                ' this command, the list is cleared and dropped.
                If param_list.Count > 0 Then
                    For Each p As SqlParameter In param_list
                        Comm.Parameters.Add(p)
                    Next
                    param_list.Clear()
                End If
                param_list = Nothing
            End With
            Try
                If DeleteInline Then
                    Comm.Transaction = DBTrans
                Else
                    Conn.Open()
                End If
                Comm.ExecuteNonQuery()
                If Not DeleteInline Then Conn.Close()
                Return EnumDeleteSchedule.Success
            Catch ex As Exception
                LogError(ex, " ::Schedules.DeleteSomeItems")
                ' Inside a transaction the failure is thrown so the caller can roll back. Without
                ' one it is returned as Error_ and nothing is thrown.
                If DeleteInline Then Throw New Exception
                Return EnumDeleteSchedule.Error_
            Finally
                If Not DeleteInline Then Conn.Dispose()
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Builds and runs one SELECT over Schedules for the columns in Cols, filtered by Filters.
    ''' Without paging, ResultsCount adds TOP n, and SortColumns and RandomResults add an ORDER BY.
    ''' With RowNumber enabled, the select becomes a CTE with a Row_number column; table d0 holds
    ''' the requested page and d1 the total row count. On an error the DataSet is returned with
    ''' whatever Fill had loaded, which may be no table at all.
    ''' </summary>
    Public Function GetDataTbl(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As DataSet
        Dim qry As New System.Text.StringBuilder
        Dim param_list As New List(Of SqlParameter)
        Dim RNEnable As Boolean = False
        ' Paging is on only when a RangeInfo is given and its Enable is True.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then RNEnable = True
        With qry
            If RNEnable Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")

                ' TOP is written here only without paging. With paging it goes on the outer select
                ' over the CTE, so it limits the page, not the numbered rows.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If

            End If

            ' Each column is followed by a comma. Without paging the last comma is removed below;
            ' with paging it separates the list from the Row_number expression.
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next

            If RNEnable Then 'Row Number Statement 
                .Append("Row_number() over ( order by ")
                Dim Sec_ As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by " whenever
                        ' SortColumns is not empty. Cutting that prefix leaves just the column
                        ' list for the OVER clause, and RandomResults then adds ",newid()".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        Sec_ = False
                    End If
                Else
                    Sec_ = False
                End If
                ' With no sort columns, the row numbers follow serial when EnumColumns has a
                ' member of that name and no group by leaves it out, and the first requested
                ' column otherwise. Either way Row_number gets an ORDER BY.
                If Not Sec_ Then
                    Dim c_ As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For a As Integer = 0 To c_.Length - 1
                        If c_(a).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            Sec_ = True
                            Exit For
                        End If
                    Next
                    If Not Sec_ Then
                        ' Cols(0) is the fallback. Paging without sort columns, when the group by
                        ' leaves Serial out, therefore needs at least one entry in Cols.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma left by the column loop.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is always part of the WHERE, so rows with Serial 0 are never returned, and
            ' each filter can begin with its connector.
            .Append(" From [Schedules] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, param_list))
            ' GROUP BY lists only the columns in GroupBy. SQL Server then accepts the query only
            ' if every column in Cols is one of them, since Cols are selected as bare names.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not RNEnable Then
                ' Example: SortColumns [Worker desc] with RandomResults gives " order by [Worker]
                ' desc,newid()". No sort columns with RandomResults gives " order by newid() ".
                ' Neither gives no ORDER BY at all.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Paging wraps the filtered select in a CTE named tbl. QueryVar captures
                ' everything up to and including ")select " so the same CTE can be written a
                ' second time for the count. Example with Cols = [Worker], no filters, no sort and
                ' rows 11 to 20: "with tbl as (select Worker,Row_number() over ( order by serial)
                ' as 'RowNumber' From [Schedules] where Serial<>0 )select  * from tbl where
                ' RowNumber between 11 and 20 order by RowNumber;", followed by the same CTE and "select  count(*) as
                ' RowsCount from tbl".
                .Append(")select ")
                Dim QueryVar As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' RowNumber.Enable is always True on this path, so the BETWEEN is always written.
                ' FromValue and ToValue go through CInt and are written into the SQL as numbers,
                ' and both bounds are included.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The two statements in one command give Fill two result sets: first the page,
                ' then RowsCount for the whole filtered set, whatever page was asked for.
                .Append(";").Append(QueryVar).Append(" count(*) as RowsCount from tbl")
                QueryVar = Nothing
            End If

        End With
        ' The DataSet is named D, and after Fill its tables are renamed d0, d1 and so on in result
        ' order, so callers can reach them by those names.
        Dim ds As New DataSet("D")
        Using Conn As New SqlConnection(ConStr)
            Using Comm As New SqlCommand(qry.ToString, Conn)
                qry = Nothing
                With Comm
                    If param_list.Count > 0 Then
                        For Each p As SqlParameter In param_list
                            Comm.Parameters.Add(p)
                        Next
                        param_list.Clear()
                    End If
                    param_list = Nothing
                End With
                ' SqlDataAdapter opens the closed connection itself for Fill and closes it
                ' afterwards, so Conn.Open is never called here.
                Using adp As New SqlDataAdapter(Comm)
                    Try
                        adp.Fill(ds)
                        Dim i As Integer
                        For i = 0 To ds.Tables.Count - 1 Step 1
                            ds.Tables(i).TableName = "d" & i
                        Next
                    Catch ex As Exception
                        LogError(ex, " ::Schedules.GetDataTbl")
                    End Try
                End Using
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable to Schedules in one transaction. Added rows get an
    ''' INSERT of the listed Columns, Modified rows an UPDATE of those columns keyed on
    ''' PrimaryColumn, and Deleted rows go through DeleteItem. Returns True when every row
    ''' succeeded. On failure its own transaction is rolled back and False returned; inside a
    ''' caller's transaction the error is thrown.
    ''' </summary>
    Public Function UpdateDataTbl(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim InsertQuery As New StringBuilder("Insert Into Schedules (")
        Dim UpdateQuery As New StringBuilder("Update Schedules set ")
        Dim params As New StringBuilder

        For Each col In Columns
            ' Example with Columns [Worker, Fromtime] and PrimaryColumn Serial: the insert is
            ' "Insert Into Schedules ([Worker],[Fromtime]) values (@Worker,@Fromtime); set
            ' @newcode=@@identity" and the update is "Update Schedules set
            ' Worker=@Worker,Fromtime=@Fromtime where Serial=@Serial".
            InsertQuery.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            ' params.Length is an Integer used as a condition, so any non-zero length counts as
            ' True and a comma goes in front of every name but the first.
            If params.Length Then
                params.Append(",")
            End If
            params.Append("@").Append(GetColumnName(col))
            UpdateQuery.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        ' @@identity reads the last identity value created in the session, and the statement hands
        ' it back through the @newcode output parameter.
        InsertQuery.Append(") values (").Append(params.ToString).Append("); set @newcode=@@identity")
        params = Nothing
        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Conn As SqlConnection = Nothing
        Dim DeleteInline As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            DeleteInline = True
        End If
        Using Comm As New SqlCommand("", Conn)
            Try
                If Not DeleteInline Then
                    Conn.Open()
                    ' DBTrans is ByRef, so the caller's variable holds the transaction started here
                    ' until it is committed or rolled back, and then Nothing again.
                    DBTrans = Conn.BeginTransaction
                End If
                ' The command is attached to the transaction in both cases, because DBTrans is now
                ' either the caller's transaction or the one just begun.
                Comm.Transaction = DBTrans
                For Each r As DataRow In Tablex.Rows
                    ' Only Added, Modified and Deleted rows lead to a command. Unchanged and
                    ' Detached rows pass through untouched.
                    Select Case r.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If r.RowState = DataRowState.Added Then
                                Comm.CommandText = InsertQuery.ToString
                            Else
                                Comm.CommandText = UpdateQuery.ToString
                            End If
                            With Comm.Parameters
                                ' One command is reused for every row, so its parameters are
                                ' cleared and rebuilt from the current row's values each time.
                                .Clear()
                                For Each c In Columns
                                    ' Every name in Columns must be a column of the DataTable.
                                    ' r.Item throws on an unknown name, and the whole batch then
                                    ' fails.
                                    .AddWithValue("@" & GetColumnName(c), r.Item(GetColumnName(c)))
                                Next
                                If r.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' Only Modified rows get the key parameter, taken from the
                                    ' row's current value of PrimaryColumn.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), r.Item(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Comm.ExecuteNonQuery()
                            ' The new identity is written into the row's Serial column whatever
                            ' PrimaryColumn is, so a table holding Added rows needs a Serial
                            ' column. The method does not call AcceptChanges, so rows keep their
                            ' states after the save.
                            If r.RowState = DataRowState.Added Then r.Item(GetColumnName(EnumColumns.Serial)) = Comm.Parameters.Item("@newcode").Value
                        Case DataRowState.Deleted
                            ' A Deleted row's current values cannot be read, so its Serial comes
                            ' from the Original version, whatever PrimaryColumn is. Inside the
                            ' transaction a failed delete throws, which rolls back the whole batch.
                            Me.DeleteItem(r.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not DeleteInline Then
                    ' The commit comes only after every row has gone through, so a single failing
                    ' row leaves none of the batch written.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Conn.Close()
                End If
                Return True
            Catch ex As Exception
                LogError(ex, " ::Schedules.UpdateDataTbl")
                If DeleteInline Then
                    ' Within a caller's transaction the error is thrown so that caller can roll
                    ' back; nothing is committed or rolled back here.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Conn.Dispose()
                End If
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Runs GetDataTbl without random ordering and turns each row of its first table into a
    ''' Scheduleinfo, copying only the columns listed in Cols; other fields keep their defaults.
    ''' Returns Nothing on any error, including when GetDataTbl produced no table, because indexing
    ''' Tables(0) then throws.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of Scheduleinfo)
        Dim List As New List(Of Scheduleinfo)
        Try
            Dim ds As DataSet = Me.GetDataTbl(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy)
            For Each r As DataRow In ds.Tables(0).Rows
                Dim Obj As New Scheduleinfo
                For Each col In Cols
                    ' The Select Case goes over the requested columns, and GetDataTbl selected
                    ' exactly those, so each entry in Cols has a matching column in the row.
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Serial))) Then
                                Obj.Serial = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Worker
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Worker))) Then
                                Obj.Worker = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Fromtime
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Fromtime))) Then
                                Obj.Fromtime = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Totime
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Totime))) Then
                                Obj.Totime = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Movedate
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movedate))) Then
                                Obj.Movedate = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Itemcode
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Itemcode))) Then
                                Obj.Itemcode = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Movetext
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movetext))) Then
                                Obj.Movetext = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Scode
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Scode))) Then
                                Obj.Scode = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Servernow
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Servernow))) Then
                                Obj.Servernow = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Client
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Client))) Then
                                Obj.Client = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.ScheduleType
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.ScheduleType))) Then
                                Obj.ScheduleType = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.SalesMan
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.SalesMan))) Then
                                Obj.SalesMan = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Branch
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Branch))) Then
                                Obj.Branch = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Resource
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Resource))) Then
                                Obj.Resource = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.Status
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Status))) Then
                                Obj.Status = r.Item(GetColumnName(col))
                            End If

                        Case EnumColumns.OperationRemarks
                            If Not IsDBNull(r.Item(GetColumnName(EnumColumns.OperationRemarks))) Then
                                Obj.OperationRemarks = r.Item(GetColumnName(col))
                            End If

                    End Select
                Next
                List.Add(Obj)
            Next

        Catch ex As Exception
            LogError(ex, " :: Schedules.GetListDataObj")
            List = Nothing
        End Try
        Return List
    End Function

    ''' <summary>
    ''' Builds a Scheduleinfo from the given values without touching the database or the cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Worker As Integer, ByVal Fromtime As Integer, ByVal Totime As Integer, ByVal Movedate As String, ByVal Itemcode As Integer, ByVal Movetext As String, ByVal Scode As Integer, ByVal Servernow As DateTime, ByVal Client As Integer, ByVal ScheduleType As Integer, ByVal SalesMan As Integer, ByVal Branch As Integer, ByVal Resource As Integer, ByVal Status As Integer, ByVal OperationRemarks As String) As Scheduleinfo
        Dim Obj As New Scheduleinfo
        With Obj
            .Serial = Serial
            .Worker = Worker
            .Fromtime = Fromtime
            .Totime = Totime
            .Movedate = Movedate
            .Itemcode = Itemcode
            .Movetext = Movetext
            .Scode = Scode
            .Servernow = Servernow
            .Client = Client
            .ScheduleType = ScheduleType
            .SalesMan = SalesMan
            .Branch = Branch
            .Resource = Resource
            .Status = Status
            .OperationRemarks = OperationRemarks
        End With
        Return Obj
    End Function


    ''' <summary>
    ''' This is the default property, so dao(serial) reads or writes the Worker column. The getter
    ''' returns the cached object's value when the cached object holds the Serial passed, and
    ''' otherwise loads that row, which also fills the cache.
    ''' </summary>
    Default Public Property Worker(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Worker
            Else
                Return Me.LoadCheckedItem(Serial).Worker
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Example: setting dao(42) = 7 runs "Update Schedules set [Worker]=@Worker where
            ' Serial=42" with @Worker set to 7. The Integer Serial is written into the text as a
            ' literal, and the new value is sent as a parameter.
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Worker)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                ' With a transaction, the update runs on that transaction's connection and the
                ' caller commits. DBTrans is ByVal here, so unlike the delete methods the property
                ' never starts a transaction of its own.
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        ' Inside a transaction the error is thrown on with its cause so the caller
                        ' can roll back. Standalone it is logged and thrown on the same way, so the
                        ' cache below is not touched.
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Worker")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            ' The cache is updated only when the database write worked or was skipped, and only
            ' when it holds this Serial; otherwise the next getter loads the row.
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Worker = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Fromtime of the row with this Serial. The getter reads the cache when it holds that row and
    ''' otherwise loads the row through LoadCheckedItem. Example: dao.Fromtime(42, False) = 900
    ''' writes nothing to the database and changes the cached value only if row 42 is the cached
    ''' one.
    ''' </summary>
    Public Property Fromtime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Fromtime
            Else
                Return Me.LoadCheckedItem(Serial).Fromtime
            End If
        End Get
        Set(ByVal Value As Integer)
            ' Example: dao.Fromtime(42) = 900 runs "Update Schedules set [Fromtime]=@Fromtime
            ' where Serial=42" with @Fromtime set to 900, then updates the cache if it holds row
            ' 42.
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Fromtime)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        ' The new exception keeps the original as its InnerException, so the
                        ' caller can still reach the SqlException and its number.
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Fromtime")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Fromtime = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Totime of the row with this Serial. Example: dao.Totime(42, True, False) = 1000 writes the
    ''' database but leaves the cached row untouched. A later getter on 42 then returns the old
    ''' cached value until GetObj reloads the row.
    ''' </summary>
    Public Property Totime(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Totime
            Else
                Return Me.LoadCheckedItem(Serial).Totime
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Totime)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Totime")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Totime = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Movedate is a String in Scheduleinfo and is sent as a string parameter; no date conversion
    ''' happens in this class. When row 42 is not cached and does not exist, the getter returns an
    ''' empty string, because GetObj then gives an object of defaults.
    ''' </summary>
    Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Movedate
            Else
                Return Me.LoadCheckedItem(Serial).Movedate
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Movedate)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Movedate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Movedate = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Itemcode of the row with this Serial. Example: reading dao.Itemcode(42) while the cache
    ''' holds row 17 calls GetObj(42), which replaces the cache. The next read of any column of row
    ''' 17 then loads row 17 again.
    ''' </summary>
    Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Itemcode
            Else
                Return Me.LoadCheckedItem(Serial).Itemcode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Itemcode)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Itemcode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Itemcode = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Movetext of the row with this Serial. The value is sent as a parameter, so quote characters
    ''' in the text are stored as typed instead of changing the statement.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Movetext
            Else
                Return Me.LoadCheckedItem(Serial).Movetext
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Movetext)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Movetext")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Movetext = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Scode of the row with this Serial. A failed write throws from the setter whether or not a
    ''' transaction was given, and in both cases the cache keeps its old value because the throw
    ''' comes before the cache update.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Scode
            Else
                Return Me.LoadCheckedItem(Serial).Scode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Scode)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Scode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Scode = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Servernow of the row with this Serial. AddWithValue infers the parameter's type from the
    ''' DateTime value. This setter and UpdateDataTbl are the only writers of this column here,
    ''' since SaveData leaves it out.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As DateTime
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Servernow
            Else
                Return Me.LoadCheckedItem(Serial).Servernow
            End If
        End Get
        Set(ByVal Value As DateTime)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Servernow)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Servernow")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Servernow = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Client of the row with this Serial. Example: inside a caller's transaction, dao.Client(42,
    ''' True, True, tx) = 5 runs the update on tx's connection. If tx is later rolled back, the
    ''' cached Client of row 42 still reads 5.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Client
            Else
                Return Me.LoadCheckedItem(Serial).Client
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Client)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Client")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Client = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' ScheduleType of the row with this Serial. When row 42 is not cached and GetObj raises an
    ''' exception, the getter throws through LoadCheckedItem with a message that names Serial 42.
    ''' </summary>
    Public Property ScheduleType(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.ScheduleType
            Else
                Return Me.LoadCheckedItem(Serial).ScheduleType
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.ScheduleType)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.ScheduleType")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.ScheduleType = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' SalesMan of the row with this Serial. UpdateDB False skips the database and
    ''' UpdateInternalObj False skips the cache, so a set with both False changes nothing.
    ''' </summary>
    Public Property SalesMan(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.SalesMan
            Else
                Return Me.LoadCheckedItem(Serial).SalesMan
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.SalesMan)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.SalesMan")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.SalesMan = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Branch of the row with this Serial. The WHERE names only the Serial column, so a Serial with
    ''' no row updates nothing and raises no error.
    ''' </summary>
    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Branch
            Else
                Return Me.LoadCheckedItem(Serial).Branch
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Branch)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Branch")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Branch = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Resource of the row with this Serial. The getter returns 0 both for a NULL Resource and for
    ''' a missing row, because GetObj skips NULL columns and leaves the defaults in place.
    ''' </summary>
    Public Property Resource(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Resource
            Else
                Return Me.LoadCheckedItem(Serial).Resource
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Resource)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Resource")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Resource = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Status of the row with this Serial. Example: dao.Status(42) = 3 with row 42 cached writes 3
    ''' to the database first and to the cached object afterwards. If the write throws, the cached
    ''' Status keeps its old value.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.Status
            Else
                Return Me.LoadCheckedItem(Serial).Status
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.Status)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.Status = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' OperationRemarks of the row with this Serial. The getter returns an empty string for a NULL
    ''' remark, since Scheduleinfo starts the field as "" and GetObj skips NULL columns.
    ''' </summary>
    Public Property OperationRemarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then
                Return Me.DataObj.OperationRemarks
            Else
                Return Me.LoadCheckedItem(Serial).OperationRemarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim qry As New System.Text.StringBuilder("Update Schedules set ")
                Dim colname As String = GetColumnName(EnumColumns.OperationRemarks)
                qry.Append("[").Append(colname).Append("]=@").Append(colname).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim UpdateInline As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    UpdateInline = True
                End If
                Using Comm As New SqlCommand(qry.ToString, Conn)
                    qry = Nothing
                    Comm.Parameters.AddWithValue("@" & colname, Value)
                    Try
                        If UpdateInline Then
                            Comm.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not UpdateInline Then Conn.Close()

                    Catch ex As Exception
                        If UpdateInline Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Schedules.OperationRemarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not UpdateInline Then Conn.Dispose()
                    End Try

                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(Me.DataObj) AndAlso Me.DataObj.Serial = Serial Then Me.DataObj.OperationRemarks = Value
            End If
        End Set
    End Property


    ''' <summary>
    ''' Maps an EnumOperation to its SQL text. The word operators carry a space on each side so they
    ''' can follow a column name directly. Contains is placed before the column by Getfilters
    ''' instead of between the column and the value.
    ''' </summary>
    Protected Function GetOperation(ByVal Operation As EnumOperation) As String
        Select Case Operation
            Case EnumOperation.Equal
                Return "="
            Case EnumOperation.LessThan
                Return "<"
            Case EnumOperation.LessThanAndEqual
                Return "<="
            Case EnumOperation.GreaterThan
                Return ">"
            Case EnumOperation.GreaterThanAndEqual
                Return ">="
            Case EnumOperation.NotEqual
                Return "<>"
            Case EnumOperation.Like_
                Return " like "
            Case EnumOperation.EqualList
                Return " in "
            Case EnumOperation.NotEqualList
                Return " not in "
            Case EnumOperation.Between
                Return " between "
            Case EnumOperation.Contains
                Return " contains "
            Case EnumOperation.NO_Operation
                Return ""
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Writes the integers as an inline IN list that always starts with -1, so an empty list still
    ''' gives the valid SQL "(-1)". Example: [3, 8] gives "(-1, 3, 8)".
    ''' </summary>
    Protected Function GetSerialsStrFromList(ByVal Serials As List(Of Integer)) As String
        Dim strs As New System.Text.StringBuilder("(-1")
        For Each Serial As Integer In Serials
            strs.Append(", ").Append(Serial)
        Next
        strs.Append(")")
        Return strs.ToString
    End Function

    Public Shared Sub LogError(ByVal ExceptionStr As Exception, ByVal LocationStr As String)

    End Sub

    ''' <summary>
    ''' Returns the database column name for a member. Every named member is listed, and
    ''' NoColumnName gives an empty string. Any other numeric value falls back to the enum's
    ''' ToString, which for an undefined value is the number as text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Worker
                Return "Worker"
            Case EnumColumns.Fromtime
                Return "Fromtime"
            Case EnumColumns.Totime
                Return "Totime"
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Itemcode
                Return "Itemcode"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Client
                Return "Client"
            Case EnumColumns.ScheduleType
                Return "ScheduleType"
            Case EnumColumns.SalesMan
                Return "SalesMan"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Resource
                Return "Resource"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.OperationRemarks
                Return "OperationRemarks"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select

    End Function

    ''' <summary>
    ''' Builds the ORDER BY text, or an empty string when there is nothing to sort by. Example:
    ''' [SortColumn(Worker), SortColumn(Fromtime, True)] gives " order by [Worker],[Fromtime] desc".
    ''' GetDataTbl relies on the " order by " prefix being present whenever SortCols is not empty.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim qry As New System.Text.StringBuilder

        With qry
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If RandomResults Then
                If qry.Length > 0 Then
                    ' newid() gives each row a fresh GUID, so ordering by it shuffles the rows.
                    ' After real sort columns it only orders tied rows at random.
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If

        End With
        Return qry.ToString

    End Function

    ''' <summary>
    ''' Turns the criteria into SQL text that follows the fixed first term of the WHERE, and adds a
    ''' parameter to PList for every Txt, RangeValues, Dec, Date_ or Boolean_ value. Each criterion
    ''' is written as connector, optional "(", condition, optional ")". Nothing or an empty list
    ''' gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim qry As New System.Text.StringBuilder
        If Not IsNothing(Filters) Then
            With qry
                Dim ShowItem As Boolean = True
                ' ShowItem is reset for each criterion, so a disabled range hides only itself.
                For Each cr As Criteria In Filters
                    ShowItem = True
                    ' A disabled RangeValues criterion is dropped whole, together with its
                    ' connector and any bracket it carries, so brackets on such a criterion
                    ' disappear with it.
                    If cr.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(cr.KeyValue) Then
                        ShowItem = CType(cr.KeyValue, RangeInfo).Enable
                    End If
                    If ShowItem Then
                        'operator
                        Select Case cr.ConditionType
                            Case EnumCondition_And_Or.And_
                                ' Criteria default to And_. Because the fixed Serial<>0 term comes
                                ' before them, the first criterion needs a connector too.
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, so this criterion's text is appended
                            ' directly to what came before.
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        'condition with brackets
                        Select Case cr.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")

                            Case EnumConditionPosition.CloseBracket
                                'appended after  Generating the Condition
                        End Select

                        'Condition
                        If cr.Operation = EnumOperation.Contains Then
                            ' Contains is written as a function call: " contains (" here, then the
                            ' column, ", ", the value and ")". Example: Movetext with the Txt
                            ' value red gives " and  contains (Movetext, @fv0)" with @fv0 set to
                            ' red.
                            .Append(GetOperation(cr.Operation)).Append("(")
                        End If

                        ' NoColumnName writes no column. With NO_Operation and No_DATA as well, a
                        ' criterion writes only its connector and bracket, for example " and (" to
                        ' open a group.
                        If cr.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(cr.ColName))
                        End If

                        Select Case cr.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(cr.Operation))
                        End Select

                        Select Case cr.DataType
                            Case EnumDataType.Txt
                                If cr.Operation = EnumOperation.Contains Then
                                    ' AddFilterParameter numbers the parameter by its place in
                                    ' PList, so several Txt criteria on one column each
                                    ' get their own name.
                                    .Append(AddFilterParameter(GetSearchQuery(cr.KeyValue.ToString, cr.ContainsType), PList))
                                Else
                                    ' Any other operation on text sends KeyValue.ToString as the
                                    ' parameter. With Like_ the caller's value has to carry its
                                    ' own % wildcards, because none are added here.
                                    .Append(AddFilterParameter(cr.KeyValue.ToString, PList))
                                End If
                            Case EnumDataType.ListOfInteger
                                ' The list is written into the SQL text, not sent as parameters.
                                ' With EqualList it gives, for example, " and Worker in (-1, 3,
                                ' 8)".
                                .Append(GetSerialsStrFromList(cr.KeyValue))
                            Case EnumDataType.Int
                                ' Int values are converted to Integer and written as literals, so
                                ' a value that cannot convert throws here.
                                .Append(CType(cr.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                ' ShowItem is always True here, since a disabled range never
                                ' reaches this point. With Between, the pair is written as, for
                                ' example, " and Movedate between @fv0 And @fv1".
                                If ShowItem Then
                                    With CType(cr.KeyValue, RangeInfo)
                                        ' The inner With refers to the RangeInfo, so the
                                        ' StringBuilder is named explicitly.
                                        qry.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Dec, Date_ and Boolean_ values go in as one parameter holding
                                ' the value unchanged.
                                .Append(AddFilterParameter(cr.KeyValue, PList))
                        End Select

                        If cr.Operation = EnumOperation.Contains Then
                            ' Closes the contains( call opened above, before any group bracket.
                            .Append(")")
                        End If

                        'close bracket
                        If cr.Position = EnumConditionPosition.CloseBracket Then
                            .Append(")")
                        End If
                    End If


                Next
            End With
        End If
        Return qry.ToString

    End Function

    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        Dim p As New SqlParameter()
        p.ParameterName = "@fv" & PList.Count
        p.Value = Value
        PList.Add(p)
        Return p.ParameterName
    End Function

    ''' <summary>
    ''' Builds the search text for a full-text CONTAINS predicate from space-separated words. Words
    ''' outside quotes are joined with " And " or " Or " according to ContainsType; Empty_ joins
    ''' them with nothing. A word with an odd number of double quotes toggles phrase mode, and words
    ''' inside a phrase are joined with " near ". Example: the input "red car" blue with And_
    ''' becomes "red near car" And blue, with the quotes kept.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' The split is on spaces, and the empty tokens that repeated spaces would give are
        ' dropped, so each word gets one operator.
        Dim SplitList As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim StartSearchVal As Integer = 0
        Dim ReadyForLastWords As Boolean = False
        Dim qry As New StringBuilder
        With qry
            ' Each pass writes the separator in front of the current word and then the word
            ' itself, so nothing comes before the first word.
            While StartSearchVal < SplitList.Length
                If StartSearchVal <> 0 Then
                    If ReadyForLastWords Then
                        ' Inside a phrase, words are joined by " near ", except where the previous
                        ' or the current token is a lone double quote, which is written with no
                        ' separator next to it.
                        If SplitList(StartSearchVal - 1) <> """" And SplitList(StartSearchVal) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' Empty_ has no Case, so words outside a phrase are written back to back.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If

                ' A token with an odd number of quotes flips the mode, so the first and last words
                ' of a phrase each flip it once, and a single word quoted at both ends does not. An
                ' unclosed quote leaves every remaining word joined by " near ".
                If (SplitList(StartSearchVal).Length - SplitList(StartSearchVal).Replace("""", "").Length) Mod 2 = 1 Then
                    If ReadyForLastWords Then
                        ReadyForLastWords = False
                    Else
                        ReadyForLastWords = True
                    End If
                End If

                ' Words are written as they were typed, quotes included, so the quotes still mark
                ' the phrase for the CONTAINS predicate.
                qry.Append(SplitList(StartSearchVal))
                StartSearchVal += 1
            End While
        End With
        Return qry.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and single digits from a string, matching whole
    ''' words in any case. It then collapses each run of whitespace to one space and trims the
    ''' result. Example: "The red car" becomes "red car"; "red" stays because the \b after "re" does
    ''' not match inside a longer word.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim qry As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|"
        qry &= "for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|"
        qry &= "re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|"
        qry &= "who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match, together with up to one space on each side, is replaced by a single space so
        ' the neighbouring words stay apart. The next line merges any repeated spaces this leaves.
        Dim res As String = Regex.Replace(s, qry, " ", RegexOptions.IgnoreCase)
        res = Regex.Replace(res, "\s+", " ")
        Return res.Trim
    End Function
End Class
