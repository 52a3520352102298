' Reads and writes rows of the ClientsProjects table on SQL Server, either one record at a time
' through ClientsProjectInfo or in bulk through DataSets and DataTables. GetDataTable turns column
' lists, Criteria filters, SortColumn lists, paging ranges and grouping into one parameterized
' select, and GetListDataObj and the filter form of DeleteSomeItems build on it. Writes go through
' SaveData, DeleteItem, DeleteSomeItems, UpdateDataTable and the per-column indexed properties.
' Each of these either joins a caller's SqlTransaction and its connection or opens and closes a
' connection of its own. The indexed property getters share one cached record, DataObj, which
' LoadItem replaces and which the setters patch when the Serial matches.
Imports System.Text
Imports SoftexEngine.Softex_Library_Variables_and_Routines
''' <summary>
''' Between calls, an instance keeps state only in DataObj. A getter called for a Serial other than
''' the cached one therefore reloads the whole row and evicts the previous record. Column names
''' reach the SQL text through GetColumnName, so the enum, that mapping and the literal placeholders
''' written in SaveData must agree.
''' </summary>
Public Class ClientsProjects_DAO
   Inherits SoftexDAO
   Implements IDisposable

#Region " --- Variables --- "
   ''' <summary>
   ''' A single cached record shared by all property getters and setters. It holds one Serial at a time.
   ''' </summary>
   Private DataObj As ClientsProjectInfo = Nothing

   'Set flag so we detect duplicate calls
   Private disposedValue As Boolean = False
#End Region

#Region " --- Classes --- "
   ''' <summary>
   ''' Lists the table's columns for GetColumnName, for filters, for sorting and for grouping.
   ''' NoColumnName maps to an empty name, which lets a Criteria produce an operation and value with
   ''' no column before it. GetDataTable looks up the member named Serial by its text when it needs
   ''' a default ROW_NUMBER order. If that member is renamed, the lookup fails and paging falls back
   ''' to the first selected column.
   ''' </summary>
   Public Enum EnumColumns
      Serial
      Name
      Scode
      Clientasset
      Status
      Emailconnector
      Worker
      Plannedstart
      Plannedend
      Remarks
      Notifylist
      Servernow
      NoColumnName
   End Enum
   ''' <summary>
   ''' This is the result of DeleteItem. Error_ is 0, which is also what a Nothing-initialized
   ''' variable of this type holds, so a result that was never set reads as Error_.
   ''' </summary>
   Public Enum EnumDeleteClientsProject
      Error_ = 0
      Success = 1
   End Enum
   ''' <summary>
   ''' Project states are stored as plain integers in the Status column. Declaration order gives
   ''' Planned 0 through Completed 4, and GetProjectStatusName turns a value into a display label.
   ''' </summary>
   Public Enum EnumProjectStatus
      Planned
      Working
      Suspended
      Cancelled
      Completed
   End Enum
   ''' <summary>
   ''' Plain holder for one row. Strings start as empty text and numbers as 0, so a NULL column read
   ''' by LoadItem or GetListDataObj shows up as empty text or 0 rather than Nothing.
   ''' </summary>
   Public Class ClientsProjectInfo
      Public Serial As Int32
      Public Name As String = ""
      Public Scode As Integer
      Public Clientasset As Integer
      Public Status As Integer
      Public Emailconnector As Integer
      Public Worker As Integer
      Public Plannedstart As Integer
      Public Plannedend As Integer
      Public Remarks As String = ""
      Public Notifylist As String = ""
      Public Servernow As Date
   End Class
#End Region

#Region " --- Operations --- "
   ''' <summary>
   ''' Passes the connection string and database name to SoftexDAO. Every connection this class
   ''' creates is built from ConStr.
   ''' </summary>
   Sub New(ByVal _ConStr As String, ByVal _DBName As String)
      MyBase.new(_ConStr, _DBName)
   End Sub
   ''' <summary>
   ''' Fetches one row by Serial into a new ClientsProjectInfo. If no row matches, the returned
   ''' object keeps its defaults with Serial 0; if the query throws, the error is logged and Nothing
   ''' is returned. With UpdateInternalObj True, the default, the result replaces DataObj in all
   ''' three cases, so LoadItem(15) on a missing row leaves the cache holding an empty record with
   ''' Serial 0. Pass False to read a row without disturbing the cache that the indexed properties
   ''' use.
   ''' </summary>
   Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As ClientsProjectInfo
      Dim ClientsProjectXObj As New ClientsProjectInfo
      Using Conn As New SqlClient.SqlConnection(ConStr)
         ' Serial is passed as a parameter, and columns are read by name below, so select * does
         ' not tie the code to the table's column order.
         Using Comm As New SqlClient.SqlCommand("select * from [ClientsProjects] " & _
                                                                        "where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
            With Comm.Parameters
               .AddWithValue("@Serial", Serial)
            End With
            Try
               Conn.Open()
               Dim Read As SqlClient.SqlDataReader = Comm.ExecuteReader
               ' Only the first returned row is read.
               If Read.Read Then
                  ' Serial is copied only when a row exists, which keeps Serial 0 as the sign of a
                  ' missing row for GetCachedItem.
                  ClientsProjectXObj.Serial = Serial
                  ' Each column is checked for DBNull before it is assigned, so NULL leaves the
                  ' field at its default. The assignments convert implicitly from Object to the
                  ' field's type.
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Name))) Then
                     ClientsProjectXObj.Name = Read(GetColumnName(EnumColumns.Name))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Scode))) Then
                     ClientsProjectXObj.Scode = Read(GetColumnName(EnumColumns.Scode))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Clientasset))) Then
                     ClientsProjectXObj.Clientasset = Read(GetColumnName(EnumColumns.Clientasset))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Status))) Then
                     ClientsProjectXObj.Status = Read(GetColumnName(EnumColumns.Status))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Emailconnector))) Then
                     ClientsProjectXObj.Emailconnector = Read(GetColumnName(EnumColumns.Emailconnector))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Worker))) Then
                     ClientsProjectXObj.Worker = Read(GetColumnName(EnumColumns.Worker))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Plannedstart))) Then
                     ClientsProjectXObj.Plannedstart = Read(GetColumnName(EnumColumns.Plannedstart))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Plannedend))) Then
                     ClientsProjectXObj.Plannedend = Read(GetColumnName(EnumColumns.Plannedend))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Remarks))) Then
                     ClientsProjectXObj.Remarks = Read(GetColumnName(EnumColumns.Remarks))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Notifylist))) Then
                     ClientsProjectXObj.Notifylist = Read(GetColumnName(EnumColumns.Notifylist))
                  End If
                  If Not IsDBNull(Read(GetColumnName(EnumColumns.Servernow))) Then
                     ClientsProjectXObj.Servernow = Read(GetColumnName(EnumColumns.Servernow))
                  End If
               End If
               ' The reader is closed before the connection. If an exception skips these lines,
               ' the Using blocks still dispose the command and the connection.
               Read.Close()
               Read = Nothing
               Conn.Close()
            Catch ex As Exception
               LogError(ex, " :: ClientsProjects.LoadItem")
               ' Returning Nothing here is what makes GetCachedItem raise its load error for this
               ' Serial.
               ClientsProjectXObj = Nothing
            End Try
         End Using
      End Using
      ' This runs after the Using blocks, so the connection is already closed when the cache
      ' changes.
      If UpdateInternalObj Then DataObj = ClientsProjectXObj
      Return ClientsProjectXObj
   End Function
   ''' <summary>
   ''' Inserts a row when Serial is 0 and otherwise updates every writable column of the row with
   ''' that Serial. It returns a SaveResult whose Serial is the new identity for an insert, the
   ''' given Serial for an update, or 0 on failure. With DBTrans the command runs on the
   ''' transaction's connection, which is neither opened nor closed here; without it, a private
   ''' connection is opened and disposed. In both cases errors are logged and turned into a result
   ''' rather than thrown, so a caller inside a transaction must check the result to decide whether
   ''' to roll back.
   ''' </summary>
   Public Function SaveData(ByVal Serial As Int32, _
                                    ByVal Name As String, _
                                    ByVal Scode As Integer, _
                                    ByVal Clientasset As Integer, _
                                    ByVal Status As Integer, _
                                    ByVal Emailconnector As Integer, _
                                    ByVal Worker As Integer, _
                                    ByVal Plannedstart As Integer, _
                                    ByVal Plannedend As Integer, _
                                    ByVal Remarks As String, _
                                    ByVal Notifylist As String, _
                             Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
      Dim ReturnResult As New SaveResult
      Dim Conn As SqlClient.SqlConnection = Nothing
      Dim InsideTrans As Boolean = False
      ' A supplied transaction decides the connection: its own connection is used as is, and
      ' InsideTrans marks that this method must not open, close or dispose it.
      If IsNothing(DBTrans) Then
         Conn = New SqlClient.SqlConnection(ConStr)
      Else
         Conn = DBTrans.Connection
         InsideTrans = True
      End If
      Dim sb As New StringBuilder
      ' Serial 0 is the insert marker. SaveData(0, ...) inserts a row and reports the identity the
      ' database assigns, while SaveData(15, ...) rewrites row 15.
      If Serial = 0 Then
         ' The insert and the identity capture run as one batch on the same command. @@identity is
         ' therefore read in the same session right after the insert and lands in the @newcode
         ' output parameter. Servernow appears in neither statement, so SaveData does not write
         ' it.
         sb.Append("Insert Into ClientsProjects" & _
                                            " ([").Append(GetColumnName(EnumColumns.Name)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Scode)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Clientasset)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Status)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Emailconnector)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Worker)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Plannedstart)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Plannedend)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Remarks)).Append("]," & _
                                            "[").Append(GetColumnName(EnumColumns.Notifylist)).Append("])" & _
                                            " Values (@Name,@Scode,@Clientasset,@Status,@Emailconnector,@Worker,@Plannedstart,@Plannedend,@Remarks,@Notifylist)" & _
                                            " set @newcode=@@identity")
      Else
         ' The update's row count is not read, so an update of a Serial that has no row still
         ' reports Success.
         sb.Append("UPDATE ClientsProjects" & _
                    " SET" & _
                    " [").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name," & _
                    "[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode," & _
                    "[").Append(GetColumnName(EnumColumns.Clientasset)).Append("]= @Clientasset," & _
                    "[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status," & _
                    "[").Append(GetColumnName(EnumColumns.Emailconnector)).Append("]= @Emailconnector," & _
                    "[").Append(GetColumnName(EnumColumns.Worker)).Append("]= @Worker," & _
                    "[").Append(GetColumnName(EnumColumns.Plannedstart)).Append("]= @Plannedstart," & _
                    "[").Append(GetColumnName(EnumColumns.Plannedend)).Append("]= @Plannedend," & _
                    "[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks," & _
                    "[").Append(GetColumnName(EnumColumns.Notifylist)).Append("]= @Notifylist where Serial=@Serial")
      End If
      Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
         sb = Nothing
         Comm.CommandType = CommandType.Text
         With Comm.Parameters
            ' Every parameter is added for both statements, even though the insert text has no
            ' @Serial and the update text does not use @newcode. The parameter names are built
            ' from GetColumnName while the SQL text above spells them out literally, so the two
            ' must stay equal.
            .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
            .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
            .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
            .AddWithValue("@" & GetColumnName(EnumColumns.Clientasset), Clientasset)
            .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
            .AddWithValue("@" & GetColumnName(EnumColumns.Emailconnector), Emailconnector)
            .AddWithValue("@" & GetColumnName(EnumColumns.Worker), Worker)
            .AddWithValue("@" & GetColumnName(EnumColumns.Plannedstart), Plannedstart)
            .AddWithValue("@" & GetColumnName(EnumColumns.Plannedend), Plannedend)
            .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
            .AddWithValue("@" & GetColumnName(EnumColumns.Notifylist), Notifylist)
            ' The output parameter receives a value only from the insert batch.
            .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
         End With
         ' A command on a connection with an open transaction must carry that transaction, or
         ' SqlClient refuses to run it.
         If InsideTrans Then Comm.Transaction = DBTrans
         Try
            If Not InsideTrans Then Conn.Open()
            Comm.ExecuteNonQuery()
            If Serial = 0 Then
               ' For an update, Serial keeps the value passed in. For an insert it takes the
               ' output value; if the database assigns identity 42, that number goes into the
               ' result.
               Serial = Comm.Parameters("@newcode").Value
            End If
            If Not InsideTrans Then Conn.Close()
            ReturnResult.Finish(Serial, Result.Success, "")
         Catch sEx As SqlClient.SqlException
            LogError(sEx, " ::ClientsProjects.SaveData")
            ' SQL Server error 2601 is a duplicate key in a unique index. It is reported as
            ' SavedBefore with Serial 0 instead of as a plain error.
            If sEx.Number = 2601 Then
               ReturnResult.Finish(0, Result.SavedBefore, "")
            Else
               ReturnResult.Finish(0, Result.Error_, "")
            End If
         Catch ex As Exception
            LogError(ex, " ::ClientsProjects.SaveData")
            ReturnResult.Finish(0, Result.Error_, "")
         Finally
            ' Only a connection created here is disposed; a caller's transaction connection stays
            ' open for its next commands.
            If Not InsideTrans Then Conn.Dispose()
         End Try
      End Using
      Return ReturnResult
   End Function
   ''' <summary>
   ''' Deletes the row with this Serial and reports Success even when no row matched. Connection and
   ''' transaction handling follow SaveData, but failures are handled differently. Inside a caller's
   ''' transaction the error is logged and a new exception is thrown so the caller's catch can roll
   ''' back; on a private connection, Error_ is returned. DeleteSomeItems relies on the throwing
   ''' form.
   ''' </summary>
   Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteClientsProject
      ' Nothing for this enum is 0, so Result starts as Error_.
      Dim Result As EnumDeleteClientsProject = Nothing
      Dim Conn As SqlClient.SqlConnection = Nothing
      Dim InsideTrans As Boolean = False
      If IsNothing(DBTrans) Then
         Conn = New SqlClient.SqlConnection(ConStr)
      Else
         Conn = DBTrans.Connection
         InsideTrans = True
      End If
      ' Unlike SaveData, the key column is written here as Serial directly rather than through
      ' GetColumnName.
      Using Comm As New SqlClient.SqlCommand("DELETE FROM ClientsProjects WHERE Serial=@Serial", Conn)
         Comm.CommandType = CommandType.Text
         With Comm.Parameters
            .AddWithValue("@Serial", Serial)
         End With
         Try
            ' The single-line If either enlists the command in the caller's transaction or opens
            ' the private connection, never both.
            If InsideTrans Then Comm.Transaction = DBTrans Else Conn.Open()
            Comm.ExecuteNonQuery()
            If Not InsideTrans Then Conn.Close()
            Result = EnumDeleteClientsProject.Success
         Catch ex As Exception
            LogError(ex, " ::ClientsProjects.DeleteItem")
            If InsideTrans Then Throw New Exception Else Result = EnumDeleteClientsProject.Error_
         Finally
            If Not InsideTrans Then Conn.Dispose()
         End Try
      End Using
      Return Result
   End Function
   ''' <summary>
   ''' Deletes all listed Serials as one unit. Without a caller's transaction, it opens a
   ''' connection, starts its own transaction, runs DeleteItem for each Serial inside it and commits
   ''' only after every delete has succeeded. Any failure rolls back all earlier deletes and returns
   ''' False. With a caller's transaction it neither commits nor rolls back and throws on failure,
   ''' leaving that decision to the caller. An empty list deletes nothing and returns True.
   ''' </summary>
   Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
      Dim Result As Boolean = False
      Dim Conn As SqlClient.SqlConnection = Nothing
      Dim InsideTrans As Boolean = False
      If IsNothing(DBTrans) Then
         Conn = New SqlClient.SqlConnection(ConStr)
      Else
         Conn = DBTrans.Connection
         InsideTrans = True
      End If
      Try
         If Not InsideTrans Then
            Conn.Open()
            ' DBTrans is ByRef, so the caller's variable holds this local transaction during the
            ' call. It is set back to Nothing before returning.
            DBTrans = Conn.BeginTransaction()
         End If
         For Each Serial As Int32 In Serials
            ' Passing the transaction makes DeleteItem treat itself as inside a transaction, so a
            ' failed delete arrives here as an exception and goes straight to the catch.
            If DeleteItem(Serial, DBTrans) <> EnumDeleteClientsProject.Success Then
               Throw New Exception
            End If
         Next
         If Not InsideTrans Then
            DBTrans.Commit()
            Conn.Close()
         End If
         Result = True
      Catch ex As Exception
         LogError(ex, " ::ClientsProjects.DeleteSomeItems")
         Result = False
         ' Inside a caller's transaction the failure is passed up as a new exception, because the
         ' caller owns the rollback.
         If InsideTrans Then
            Throw New Exception
         Else
            ' DBTrans is still Nothing if Conn.Open failed before BeginTransaction, which is why
            ' it is checked before rolling back.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
         End If
      Finally
         ' Both statements after Then belong to the single-line If, so a caller's transaction and
         ' connection are left untouched.
         If Not InsideTrans Then DBTrans = Nothing : Conn.Dispose()
      End Try
      Return Result
   End Function
   ''' <summary>
   ''' Deletes every row that matches the filters. It asks GetDataTable for the Serial column only,
   ''' in the same transaction, collects the Serials and hands them to the list overload. Rows with
   ''' Serial 0 are never selected, because GetDataTable always adds Serial&lt;&gt;0. No match gives
   ''' an empty list and returns True, while a failed select without a transaction yields a DataSet
   ''' with no tables and returns False.
   ''' </summary>
   Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
      Dim Result As Boolean = False
      Dim FilterColumns As New List(Of EnumColumns)
      FilterColumns.Add(EnumColumns.Serial)
      Dim ToBeDeletedSerials As New List(Of Int32)
      ' The empty positions leave RowNumber, ResultsCount, SortColumns, RandomResults and GroupBy
      ' at their defaults, so this is a plain unpaged select.
      Dim Ds As DataSet = GetDataTable(FilterColumns, Filters, , , , , , DBTrans)
      If Ds.Tables.Count = 0 Then Return False
      For Each Row As DataRow In Ds.Tables(0).Rows
         ' Each value is converted implicitly from the DataRow's Object to Int32.
         ToBeDeletedSerials.Add(Row(GetColumnName(EnumColumns.Serial)))
      Next
      If DeleteSomeItems(ToBeDeletedSerials, DBTrans) Then Result = True
      Return Result
   End Function
   ''' <summary>
   ''' Builds and runs one select on ClientsProjects and returns the result as a DataSet whose
   ''' tables are renamed d0, d1 and so on. Without paging there is one table of the chosen columns.
   ''' With RowNumber enabled, the query becomes a common table expression numbered by ROW_NUMBER,
   ''' and the batch returns two tables. d0 holds the requested page plus a RowNumber column, and d1
   ''' holds one RowsCount value counting every matching row before the page range and top are
   ''' applied. Filter values travel as parameters collected in prms.
   ''' </summary>
   Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
                                ByVal Filters As List(Of Criteria), _
                       Optional ByVal RowNumber As RangeInfo = Nothing, _
                       Optional ByVal ResultsCount As Int32 = 0, _
                       Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                       Optional ByVal RandomResults As Boolean = False, _
                       Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                       Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
      Dim sb As New StringBuilder
      Dim prms As New List(Of SqlClient.SqlParameter)
      Dim PagingExist As Boolean = False

      ' Paging is on only when a RowNumber range is given and enabled. Every later paging test
      ' reads PagingExist, so RowNumber is known to be non-null there.
      If Not IsNothing(RowNumber) Then
         If RowNumber.Enable Then PagingExist = True
      End If

      With sb
         If PagingExist Then
            .Append("with tbl as (select ")
         Else
            .Append("select ")
            ' Without paging, top limits the whole result here. With paging, top is applied to the
            ' outer select over the numbered rows instead.
            If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
         End If
         ' Column names are written without brackets, and each is followed by a comma. In paged
         ' mode the last comma separates the columns from Row_number; otherwise it is removed
         ' below.
         For Each Col As EnumColumns In Cols
            .Append(GetColumnName(Col)).Append(",")
         Next
         If PagingExist Then
            .Append("Row_number() over ( order by ")
            ' Found starts True and drops to False when the caller gave nothing to order by.
            Dim Found As Boolean = True
            If Not IsNothing(SortColumns) Then
               ' GetSortQuery returns text that starts with the exact string " order by ", so
               ' cutting that prefix leaves just the column list for the OVER clause. With
               ' RandomResults that list ends in newid(), which numbers rows in a random order.
               ' When no sort columns are given, RandomResults has no effect in paged mode.
               If SortColumns.Count > 0 Then .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length)) Else Found = False
            Else
               Found = False
            End If
            ' With no sort columns, ROW_NUMBER is ordered by serial. EnumColumns contains Serial, so
            ' this search finds it and the Cols(0) fallback is reached only when a group by leaves
            ' serial out.
            If Not Found Then
               Dim Names() As String = System.Enum.GetNames(GetType(EnumColumns))
               For i As Int32 = 0 To Names.Length - 1
                  If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                     .Append("serial") : Found = True : Exit For
                  End If
               Next
               ' Example: Cols {Status}, GroupBy {Status} and no sort columns leave Serial out of
               ' the group, so rows are numbered by Status, the first selected column.
               If Not Found Then .Append(GetColumnName(Cols(0)))
            End If
            .Append(") as 'RowNumber'")
         Else
            ' Drops the trailing comma from the column list.
            .Remove(.Length - 1, 1)
         End If
         ' The fixed Serial<>0 condition excludes rows with Serial 0 and gives Getfilters a clause
         ' to attach to, since each criterion starts with and or or. SQL gives and priority over
         ' or. A criterion with ConditionType OR_ that Position does not wrap in brackets is
         ' therefore or-ed against Serial<>0 and the earlier criteria taken together.
         .Append(" From [ClientsProjects] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
         ' Getfilters appends its parameters to prms, and they are moved onto the command further
         ' down.
         .Append(Getfilters(Filters, prms))
         ' Group by follows the where clause. Every selected column must then be grouped or
         ' aggregated, or SQL Server rejects the query.
         If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
            .Append(" Group by ")
            For Each Col As EnumColumns In GroupBy
               .Append(GetColumnName(Col)).Append(",")
            Next
            .Remove(.Length - 1, 1)
         End If
         If Not PagingExist Then
            ' Appends nothing when there are no sort columns and RandomResults is False.
            .Append(GetSortQuery(SortColumns, RandomResults))
         Else
            ' Tmp captures the whole common table expression up to the outer select, so it can be
            ' reused for the count statement.
            .Append(")select ")
            Dim Tmp As String = .ToString
            If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
            .Append(" * from tbl")
            If RowNumber.Enable Then
               ' Range bounds are converted with CInt and are inclusive. FromValue 11 and ToValue
               ' 20 return rows numbered 11 to 20, the second page of ten.
               .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
            End If
            .Append(" order by RowNumber")
            ' A common table expression lives for one statement only, so the count repeats it
            ' after the semicolon. Example with Cols {Serial, Name}, range 11 to 20 and no sort:
            ' tbl selects Serial,Name,Row_number() over ( order by serial), the first statement
            ' returns rows 11 to 20, and the second selects count(*) as RowsCount from the same
            ' tbl.
            .Append(";").Append(Tmp).Append(" count(*) as RowsCount from tbl")
            Tmp = Nothing
         End If
      End With
      Dim ds As New DataSet("D")
      Dim Conn As SqlClient.SqlConnection = Nothing
      ' A private connection is left closed, because SqlDataAdapter.Fill opens a closed connection
      ' itself and closes it again afterwards. With a transaction, its already open connection is
      ' used.
      If IsNothing(DBTrans) Then
         Conn = New SqlClient.SqlConnection(ConStr)
      Else
         Conn = DBTrans.Connection
      End If
      Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
         sb = Nothing
         ' The parameters built by Getfilters are moved onto the command, and the temporary list
         ' is emptied.
         If prms.Count > 0 Then
            For Each prm As SqlClient.SqlParameter In prms
               Comm.Parameters.Add(prm)
            Next
            prms.Clear()
         End If
         prms = Nothing
         ' Fill runs the command inside the caller's transaction, so it sees that transaction's
         ' uncommitted changes, such as rows deleted earlier in the same transaction.
         If Not IsNothing(DBTrans) Then Comm.Transaction = DBTrans
         Using Da As New SqlClient.SqlDataAdapter(Comm)
            Try
               Da.Fill(ds)
               For i As Int32 = 0 To ds.Tables.Count - 1
                  ' Tables are named by position. GetListDataObj and DeleteSomeItems read
                  ' Tables(0), and in paged mode the row count is in d1.
                  ds.Tables(i).TableName = "d" & i
               Next
            Catch ex As Exception
               LogError(ex, " ::ClientsProjects.GetDataTable")
               ' Without a transaction the error is only logged, and the DataSet comes back with
               ' whatever Fill produced, possibly no tables. With a transaction, a new exception
               ' carrying the full error text is thrown.
               If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
            End Try
         End Using
      End Using
      Return ds
   End Function
   ''' <summary>
   ''' Writes the pending changes of a DataTable back to ClientsProjects. Added rows are inserted
   ''' and get their new identity in the Serial column. Modified rows are updated by PrimaryColumn,
   ''' Deleted rows are deleted by their original PrimaryColumn value, and other row states are
   ''' skipped. Everything runs in one transaction, either the caller's or a private one that is
   ''' committed only when every row has succeeded. Row changes are not accepted here, so the table
   ''' still shows its changes when this returns.
   ''' </summary>
   Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), _
                                   ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
      ' Both statements are built once from Columns and reused for every row. Example: Columns
      ' {Name, Status} with PrimaryColumn Serial give Insert Into ClientsProjects
      ' ([Name],[Status]) values (@Name,@Status); set @newcode=@@identity and Update
      ' ClientsProjects set Name=@Name,Status=@Status where Serial=@Serial.
      Dim sbInsert As New StringBuilder("Insert Into ClientsProjects (")
      Dim sbUpdate As New StringBuilder("Update ClientsProjects set ")
      Dim Tmp As New StringBuilder
      For Each col As EnumColumns In Columns
         sbInsert.Append("[").Append(GetColumnName(col)).Append("]").Append(",")

         ' Tmp gathers the insert's value placeholders, with a comma before each one after the
         ' first.
         If Tmp.Length <> 0 Then Tmp.Append(",")
         Tmp.Append("@").Append(GetColumnName(col))

         sbUpdate.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
      Next
      ' Removes the trailing comma from the insert column list before the values part is added.
      sbInsert.Remove(sbInsert.Length - 1, 1)
      sbInsert.Append(") values (").Append(Tmp.ToString).Append("); set @newcode=@@identity")
      Tmp = Nothing
      sbUpdate.Remove(sbUpdate.Length - 1, 1)
      sbUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
      Dim Conn As SqlClient.SqlConnection = Nothing
      Dim InsideTrans As Boolean = False
      Dim Result As Boolean
      If IsNothing(DBTrans) Then
         Conn = New SqlClient.SqlConnection(ConStr)
      Else
         Conn = DBTrans.Connection
         InsideTrans = True
      End If
      Using Comm As New SqlClient.SqlCommand("", Conn)
         Try
            If Not InsideTrans Then
               ' Without a caller's transaction a private one is started. Because DBTrans is
               ' ByRef, the caller's variable holds it until the Finally clears it.
               Conn.Open() : DBTrans = Conn.BeginTransaction
            End If
            Comm.Transaction = DBTrans
            ' Rows marked Deleted stay in the Rows collection until changes are accepted, so this
            ' one loop sees inserts, updates and deletes.
            For Each row As DataRow In Tablex.Rows
               Select Case row.RowState
                  Case DataRowState.Added, DataRowState.Modified
                     If row.RowState = DataRowState.Added Then Comm.CommandText = sbInsert.ToString Else Comm.CommandText = sbUpdate.ToString

                     ' The command is reused, so the parameters from the previous row are cleared
                     ' first.
                     With Comm.Parameters : .Clear()
                        For Each col As EnumColumns In Columns
                           ' Values are read from the row's current version under the column's own
                           ' name, so the DataTable's column names must match GetColumnName.
                           .AddWithValue("@" & GetColumnName(col), row(GetColumnName(col)))
                        Next
                        If row.RowState = DataRowState.Added Then
                           .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                        Else
                           .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                        End If
                     End With
                     Comm.ExecuteNonQuery()
                     If row.RowState = DataRowState.Added Then
                        ' The new identity goes into the Serial column whatever PrimaryColumn is.
                        ' Writing a value into an Added row leaves its state Added.
                        row(GetColumnName(EnumColumns.Serial)) = Comm.Parameters("@newcode").Value
                     End If
                  Case DataRowState.Deleted
                     ' Deleted rows expose only their original values, so the key is read from
                     ' DataRowVersion.Original. A failed delete throws, which rolls back the
                     ' whole table.
                     Comm.CommandText = "DELETE FROM ClientsProjects WHERE [" & GetColumnName(PrimaryColumn) & "]=@" & GetColumnName(PrimaryColumn)
                     With Comm.Parameters : .Clear()
                        .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn), DataRowVersion.Original))
                     End With
                     Comm.ExecuteNonQuery()
               End Select
            Next
            If Not InsideTrans Then
               ' The commit happens only after every row has succeeded.
               DBTrans.Commit()
               Conn.Close()
            End If
            Result = True
         Catch ex As Exception
            LogError(ex, " ::ClientsProjects.UpdateDataTable")
            Result = False
            ' Inside a caller's transaction the original error is logged, and a new exception
            ' without it is thrown to the caller.
            If InsideTrans Then
               Throw New Exception
            Else
               If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            End If
         Finally
            ' Clears the caller's ByRef variable and disposes the private connection. Both steps
            ' are skipped when the transaction came from the caller.
            If Not InsideTrans Then DBTrans = Nothing : Conn.Dispose()
         End Try
      End Using
      Return Result
   End Function
   ''' <summary>
   ''' Runs GetDataTable without a transaction and with RandomResults False, then turns each row of
   ''' the first table into a ClientsProjectInfo holding only the requested Cols; fields not
   ''' requested keep their defaults. Paging and grouping pass through, but the RowNumber column and
   ''' the count table are ignored. Any error, including a DataSet with no tables after a failed
   ''' select, is logged and makes the result Nothing rather than an empty list.
   ''' </summary>
   Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns) _
                                , ByVal Filters As List(Of Criteria) _
                                , Optional ByVal RowNumber As RangeInfo = Nothing _
                                , Optional ByVal ResultsCount As Int32 = 0 _
                                , Optional ByVal SortColumns As List(Of SortColumn) = Nothing _
                                , Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ClientsProjectInfo)
      Dim LoadedList As New List(Of ClientsProjectInfo)
      Try
         For Each row As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
            Dim p As New ClientsProjectInfo
            ' Fields are set only for requested columns. Asking for {Serial, Name} yields objects
            ' with Status 0 even when the stored Status is 3.
            For Each Col As EnumColumns In Cols
               Select Case Col
                  Case EnumColumns.Serial
                     ' Each value is null-checked and converted explicitly: CInt for integer
                     ' columns, CType for text and CDate for Servernow.
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Serial = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Name
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Name = CType(row(GetColumnName(Col)), String)
                  Case EnumColumns.Scode
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Scode = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Clientasset
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Clientasset = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Status
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Status = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Emailconnector
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Emailconnector = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Worker
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Worker = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Plannedstart
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Plannedstart = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Plannedend
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Plannedend = CInt(row(GetColumnName(Col)))
                  Case EnumColumns.Remarks
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Remarks = CType(row(GetColumnName(Col)), String)
                  Case EnumColumns.Notifylist
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Notifylist = CType(row(GetColumnName(Col)), String)
                  Case EnumColumns.Servernow
                     If Not IsDBNull(row(GetColumnName(Col))) Then p.Servernow = CDate(row(GetColumnName(Col)))
               End Select
            Next
            LoadedList.Add(p)
         Next
      Catch ex As Exception
         LogError(ex, " :: ClientsProjects.GetListDataObj") : LoadedList = Nothing
      End Try
      Return LoadedList
   End Function
   ''' <summary>
   ''' Packs the given values into a new ClientsProjectInfo without touching the database or the
   ''' cache. Servernow is taken as given.
   ''' </summary>
   Public Function GetObject(ByVal Serial As Int32, ByVal Name As String, ByVal Scode As Integer, ByVal Clientasset As Integer, ByVal Status As Integer, ByVal Emailconnector As Integer, ByVal Worker As Integer, ByVal Plannedstart As Integer, ByVal Plannedend As Integer, ByVal Remarks As String, ByVal Notifylist As String, ByVal Servernow As Date) As ClientsProjectInfo
      Dim Obj As New ClientsProjectInfo
      With Obj
         .Serial = Serial
         .Name = Name
         .Scode = Scode
         .Clientasset = Clientasset
         .Status = Status
         .Emailconnector = Emailconnector
         .Worker = Worker
         .Plannedstart = Plannedstart
         .Plannedend = Plannedend
         .Remarks = Remarks
         .Notifylist = Notifylist
         .Servernow = Servernow
      End With
      Return Obj
   End Function
#End Region

#Region " --- Field Properties --- "
   ''' <summary>
   ''' Serves the indexed property getters. Whenever the cache is empty or holds another Serial, it
   ''' reloads through LoadItem, which replaces DataObj, and it throws when that load failed. For a
   ''' Serial with no row, the cache ends up with Serial 0 and default fields, which are returned,
   ''' and the next read of that Serial reloads because 0 differs from it. Example: reading Name(7)
   ''' then Status(7) runs one query, while Name(7), Name(8), Name(7) runs three.
   ''' </summary>
   Private Function GetCachedItem(ByVal Serial As Int32) As ClientsProjectInfo
      If IsNothing(DataObj) OrElse DataObj.Serial <> Serial Then LoadItem(Serial)
      If IsNothing(DataObj) Then Throw New Exception("ClientsProjects record could not be loaded")
      Return DataObj
   End Function
   ''' <summary>
   ''' This is the default property, so an instance indexed by a Serial reads or writes Name. The
   ''' setter changes one column: first in the database when UpdateDB is True, then in the cache
   ''' when UpdateInternalObj is True. DBTrans joins the write to a caller's transaction, and unlike
   ''' in the other write methods it is passed ByVal here.
   ''' </summary>
   Default Public Property Name(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                             , Optional ByVal UpdateInternalObj As Boolean = True _
                                             , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
      Get
         ' The getter returns the cached record when it holds this Serial. Otherwise it loads
         ' the record for that Serial, which also replaces the cache.
         Return GetCachedItem(Serial).Name
      End Get
      Set(ByVal Value As String)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Name)
            ' The Serial is written into the text as a number, while the new value is a parameter.
            ' For Serial 15 the text is Update ClientsProjects set [Name]=@Name where Serial=15.
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            ' Both statements after Else belong to the single-line If, so TransDefined is set only
            ' when a caller's transaction is used.
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  ' Inside a caller's transaction the error is thrown again so the caller can roll
                  ' back. Without one it is logged and then thrown, so the cached copy is not changed.
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Name") : Throw New Exception(ex.ToString)
               Finally
                  ' Disposes only a connection opened here.
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            ' UpdateDB False with UpdateInternalObj True changes only the cached copy. The cache
            ' takes the value only if it holds this Serial; otherwise it is left as it is.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Reads or writes the Scode column of one row with the same pattern as Name: the getter goes
   ''' through the one-record cache, and the setter runs a single-column update followed by a cache
   ''' patch.
   ''' </summary>
   Public Property Scode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                           , Optional ByVal UpdateInternalObj As Boolean = True _
                                           , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         ' A load that raises an error makes this getter throw, while a Serial with no row returns
         ' 0.
         Return GetCachedItem(Serial).Scode
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Scode)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  ' Inside a transaction the thrown exception carries the original as its inner
                  ' exception; otherwise it carries the full error text as its message.
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Scode") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Clientasset accessor following the Name pattern. Setting it with UpdateDB True and
   ''' UpdateInternalObj False changes the table but leaves a cached copy of this Serial holding the
   ''' old value until the next LoadItem.
   ''' </summary>
   Public Property Clientasset(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                             , Optional ByVal UpdateInternalObj As Boolean = True _
                                             , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Clientasset
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Clientasset)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Clientasset") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Clientasset = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Status accessor following the Name pattern. Values 0 to 4 match EnumProjectStatus and can be
   ''' shown with GetProjectStatusName, but the setter accepts any Integer.
   ''' </summary>
   Public Property Status(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                           , Optional ByVal UpdateInternalObj As Boolean = True _
                                           , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Status
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Status)
            ' For Serial 3 and value 2, this builds Update ClientsProjects set [Status]=@Status
            ' where Serial=3, with @Status carrying 2.
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Status") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Emailconnector accessor following the Name pattern. The setter runs even when the value
   ''' equals the stored one, so each set with UpdateDB True costs one round trip.
   ''' </summary>
   Public Property Emailconnector(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                                       , Optional ByVal UpdateInternalObj As Boolean = True _
                                                       , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Emailconnector
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Emailconnector)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Emailconnector") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Emailconnector = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Worker accessor following the Name pattern. Because a getter can replace the cached record,
   ''' reading Worker for one Serial while setting fields of another drops that other record from
   ''' the cache, and later cache patches for it are skipped.
   ''' </summary>
   Public Property Worker(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                       , Optional ByVal UpdateInternalObj As Boolean = True _
                                       , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Worker
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Worker)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Worker") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Worker = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Plannedstart accessor following the Name pattern. The column is read and written as an
   ''' Integer, not as a Date.
   ''' </summary>
   Public Property Plannedstart(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                                     , Optional ByVal UpdateInternalObj As Boolean = True _
                                                     , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Plannedstart
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Plannedstart)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Plannedstart") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Plannedstart = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Plannedend accessor following the Name pattern, stored as an Integer like Plannedstart.
   ''' </summary>
   Public Property Plannedend(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                                   , Optional ByVal UpdateInternalObj As Boolean = True _
                                                   , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
      Get
         Return GetCachedItem(Serial).Plannedend
      End Get
      Set(ByVal Value As Integer)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Plannedend)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Plannedend") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Plannedend = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Remarks accessor following the Name pattern. A NULL Remarks column is returned as empty text,
   ''' because LoadItem skips NULL values.
   ''' </summary>
   Public Property Remarks(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                               , Optional ByVal UpdateInternalObj As Boolean = True _
                                               , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
      Get
         Return GetCachedItem(Serial).Remarks
      End Get
      Set(ByVal Value As String)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Remarks)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Remarks") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Notifylist accessor following the Name pattern. The string is stored as given, with no
   ''' splitting or checks here.
   ''' </summary>
   Public Property Notifylist(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                                  , Optional ByVal UpdateInternalObj As Boolean = True _
                                                  , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
      Get
         Return GetCachedItem(Serial).Notifylist
      End Get
      Set(ByVal Value As String)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Notifylist)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Notifylist") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Notifylist = Value
         End If
      End Set
   End Property
   ''' <summary>
   ''' Servernow accessor following the Name pattern. SaveData never writes this column, so in this
   ''' class it changes through this setter or through UpdateDataTable when Servernow is in its
   ''' Columns.
   ''' </summary>
   Public Property Servernow(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True _
                                                  , Optional ByVal UpdateInternalObj As Boolean = True _
                                                  , Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
      Get
         Return GetCachedItem(Serial).Servernow
      End Get
      Set(ByVal Value As Date)
         If UpdateDB Then
            Dim sb As New StringBuilder("Update ClientsProjects set ")
            Dim Col As String = GetColumnName(EnumColumns.Servernow)
            sb.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
            Dim Conn As SqlClient.SqlConnection = Nothing
            Dim TransDefined As Boolean = False
            If IsNothing(DBTrans) Then Conn = New SqlClient.SqlConnection(ConStr) Else Conn = DBTrans.Connection : TransDefined = True
            Using Comm As New SqlClient.SqlCommand(sb.ToString, Conn)
               sb = Nothing
               Comm.Parameters.AddWithValue("@" & Col, Value)
               Try
                  If TransDefined Then Comm.Transaction = DBTrans Else Conn.Open()
                  Comm.ExecuteNonQuery()
                  If Not TransDefined Then Conn.Close()
               Catch ex As Exception
                  If TransDefined Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ClientsProjects.Servernow") : Throw New Exception(ex.ToString)
               Finally
                  If Not TransDefined Then Conn.Dispose()
               End Try
            End Using
         End If
         If UpdateInternalObj Then
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = Value
         End If
      End Set
   End Property

#End Region

#Region " --- Logic --- "
   ''' <summary>
   ''' Maps each column enum to the name used in SQL text, parameter names and DataRow lookups, so
   ''' changing a returned name renames all three at once. NoColumnName gives an empty name. The
   ''' Case Else branch is reached only for values outside the declared members and returns the
   ''' value's text form.
   ''' </summary>
   Public Function GetColumnName(ByVal Col As EnumColumns) As String
      Select Case Col
         Case EnumColumns.Serial
            Return "Serial"
         Case EnumColumns.Name
            Return "Name"
         Case EnumColumns.Scode
            Return "Scode"
         Case EnumColumns.Clientasset
            Return "Clientasset"
         Case EnumColumns.Status
            Return "Status"
         Case EnumColumns.Emailconnector
            Return "Emailconnector"
         Case EnumColumns.Worker
            Return "Worker"
         Case EnumColumns.Plannedstart
            Return "Plannedstart"
         Case EnumColumns.Plannedend
            Return "Plannedend"
         Case EnumColumns.Remarks
            Return "Remarks"
         Case EnumColumns.Notifylist
            Return "Notifylist"
         Case EnumColumns.Servernow
            Return "Servernow"
         Case EnumColumns.NoColumnName
            Return ""
         Case Else
            Return Col.ToString
      End Select
   End Function
   ''' <summary>
   ''' Builds the order by clause for GetDataTable. Example: sort columns {Name descending, Serial}
   ''' give " order by [Name] desc,[Serial]", and adding RandomResults appends ",newid()".
   ''' RandomResults alone gives " order by newid() ", and no sort with no randomness gives an empty
   ''' string.
   ''' </summary>
   Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
      Dim sb As New StringBuilder
      With sb
         If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
            .Append(" order by ")
            For Each Col As SortColumn In SortCols
               .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
            Next
            .Remove(.Length - 1, 1)
         End If
         If RandomResults Then
            If sb.Length > 0 Then
               .Append(",").Append("newid()")
            Else
               .Append(" order by newid() ")
            End If
         End If
      End With
      Return sb.ToString
   End Function
   Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
      Dim sb As New StringBuilder
      If Not IsNothing(Filters) Then
         With sb
            Dim flag As Boolean = True
            For Each cr As Criteria In Filters
               flag = True
               ' A RangeValues criterion whose RangeInfo is disabled is skipped whole, connector
               ' included, so any bracket it carries is dropped too.
               If cr.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(cr.KeyValue) Then flag = CType(cr.KeyValue, RangeInfo).Enable
               If flag Then
                  Select Case cr.ConditionType
                     Case EnumCondition_And_Or.And_
                        .Append(" and ")
                     Case EnumCondition_And_Or.OR_
                        .Append(" or ")
                     ' Empty_ writes no connector before the criterion.
                     Case EnumCondition_And_Or.Empty_
                  End Select
                  Select Case cr.Position
                     Case EnumConditionPosition.OpenBracket
                        .Append("(")
                  End Select
                  Select Case cr.Operation
                     Case EnumOperation.Contains
                        ' Contains is written as a function call: its operation text, then
                        ' "(column, value)".
                        .Append(GetOperation(cr.Operation)).Append("(")
                  End Select
                  Select Case cr.ColName
                     ' NoColumnName writes no column, leaving only the operation and the value.
                     Case EnumColumns.NoColumnName
                     Case Else
                        .Append(GetColumnName(cr.ColName))
                  End Select
                  Select Case cr.Operation
                     Case EnumOperation.Contains
                        .Append(", ")
                     ' NO_Operation writes nothing between the column and the value.
                     Case EnumOperation.NO_Operation
                     Case Else
                        .Append(GetOperation(cr.Operation))
                  End Select
                  Select Case cr.DataType
                     Case EnumDataType.Txt
                        ' Each text value gets its own parameter from AddFilterParameter, numbered by
                        ' PList.Count, so two text criteria on one column can stand in one query.
                        Select Case cr.Operation
                           Case EnumOperation.Contains
                              ' For Contains, GetSearchQuery first rewrites the search text into
                              ' words joined by And, Or or near, and the result then becomes a
                              ' parameter.
                              .Append(AddFilterParameter(PList, GetSearchQuery(cr.KeyValue.ToString, cr.ContainsType)))
                           Case Else
                              .Append(AddFilterParameter(PList, cr.KeyValue.ToString))
                        End Select
                     Case EnumDataType.ListOfInteger
                        ' GetSerialsStrFromList turns the integer list into text, which is written
                        ' straight into the SQL rather than as a parameter.
                        .Append(GetSerialsStrFromList(CType(cr.KeyValue, List(Of Int32))))
                     Case EnumDataType.Int
                        ' Int values are written into the SQL as literals after CInt.
                        .Append(CInt(cr.KeyValue))
                     Case EnumDataType.RangeValues
                        If flag Then
                           With CType(cr.KeyValue, RangeInfo)
                              ' Both bounds become parameters joined by And. With two parameters
                              ' already in PList, this writes "@FilterValue2 And @FilterValue3".
                              sb.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                           End With
                        End If
                     Case EnumDataType.No_DATA
                     Case Else
                        ' Other data types pass KeyValue through as a parameter with its own type.
                        .Append(AddFilterParameter(PList, cr.KeyValue))
                  End Select
                  Select Case cr.Operation
                     Case EnumOperation.Contains
                        ' Closes the Contains call opened before the column.
                        .Append(")")
                  End Select
                  Select Case cr.Position
                     Case EnumConditionPosition.CloseBracket
                        .Append(")")
                  End Select
               End If
            Next
         End With
      End If
      Return sb.ToString
   End Function
   Private Function AddFilterParameter(ByVal PList As List(Of SqlClient.SqlParameter), ByVal Value As Object) As String
      Dim PName As String = "@FilterValue" & PList.Count
      PList.Add(New SqlClient.SqlParameter(PName, CObj(Value)))
      Return PName
   End Function

   ' GetProjectStatusName
   Public Shared Function GetProjectStatusName(ByVal _Status As EnumProjectStatus) As String
      Select Case _Status
         Case EnumProjectStatus.Planned
            Select Case Lang
               Case EnumLanguage.Arabic : Return "مخطط"
               Case EnumLanguage.English : Return "Planned"
            End Select
         Case EnumProjectStatus.Working
            Select Case Lang
               Case EnumLanguage.Arabic : Return "جارى العمل"
               Case EnumLanguage.English : Return "In Progress"
            End Select
         Case EnumProjectStatus.Suspended
            Select Case Lang
               Case EnumLanguage.Arabic : Return "موقوف عن العمل"
               Case EnumLanguage.English : Return "Suspended"
            End Select
         Case EnumProjectStatus.Cancelled
            Select Case Lang
               Case EnumLanguage.Arabic : Return "تم إلغاؤه"
               Case EnumLanguage.English : Return "Cancelled"
            End Select
         Case EnumProjectStatus.Completed
            Select Case Lang
               Case EnumLanguage.Arabic : Return "تم إنهاؤه"
               Case EnumLanguage.English : Return "Completed"
            End Select
      End Select
      Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified()
   End Function
#End Region

#Region " --- Search Criteria --- "
   ''' <summary>
   ''' One filter condition for Getfilters. It holds the column, how to read KeyValue (DataType),
   ''' the operation, the connector to earlier conditions, the bracket position and, for Contains
   ''' searches, how the words are joined. The full constructor defaults to an And_ connector, no
   ''' brackets and And_ word joining.
   ''' </summary>
   Public Class Criteria
      Public ColName As EnumColumns = Nothing
      Public DataType As EnumDataType = Nothing
      Public KeyValue As Object = New Object
      Public Operation As EnumOperation = Nothing
      Public ConditionType As EnumCondition_And_Or = Nothing
      Public Position As EnumConditionPosition = Nothing
      Public ContainsType As EnumCondition_And_Or
      Public Sub New()
      End Sub
      Public Sub New(ByVal Column As EnumColumns, _
                     ByVal DataType_ As EnumDataType, _
                     ByVal Value As Object, _
                     ByVal Operation_ As EnumOperation, _
                     Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                     Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, _
                            Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
   ''' One sort key for GetSortQuery; IsDesc adds desc after the column.
   ''' </summary>
   Public Class SortColumn
      Public Column As EnumColumns = Nothing
      Public IsDesc As Boolean = False
      Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
         Me.Column = Col
         Me.IsDesc = IsDescending
      End Sub
   End Class
#End Region

#Region " Search Functions "
   ''' <summary>
   ''' Rewrites free text for a Contains search. Tokens are joined by And or Or according to
   ''' ContainsType, or run together with no separator for any other value. Inside quotes, tokens
   ''' are joined by near instead, except next to a token that is a lone quote mark. The quote state
   ''' flips at each token with an odd number of quote marks. Example with And_: red "big car" blue
   ''' becomes red And "big near car" And blue.
   ''' </summary>
   Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
      Dim StrAfterEdit As New StringBuilder
      ' Splitting is on spaces, and the empty tokens of repeated spaces are dropped. An empty
      ' input yields no token and the result is an empty string.
      Dim StrArr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
      Dim SerachIndex As Integer = 0
      Dim QuatesExist As Boolean = False
      With StrAfterEdit
         While SerachIndex < StrArr.Length
            If SerachIndex <> 0 Then
               If QuatesExist Then
                  If StrArr(SerachIndex - 1) <> """" And StrArr(SerachIndex) <> """" Then
                     .Append(" near ")
                  End If
               ElseIf Not QuatesExist Then
                  Select Case ContainsType
                     Case EnumCondition_And_Or.And_
                        .Append(" And ") : Exit Select
                     Case EnumCondition_And_Or.OR_
                        .Append(" Or ") : Exit Select
                     Case Else
                        Exit Select
                  End Select
               End If
            End If
            ' Quote marks are counted by comparing the token's length before and after removing
            ' them. One quote opens or closes a phrase, while two in one token, as in "word",
            ' leave the state unchanged.
            If (StrArr(SerachIndex).Length - StrArr(SerachIndex).Replace("""", "").Length) Mod 2 = 1 Then
               If QuatesExist Then
                  QuatesExist = False
               Else
                  QuatesExist = True
               End If
            End If
            StrAfterEdit.Append(StrArr(SerachIndex))

            SerachIndex += 1
         End While
      End With

      Return StrAfterEdit.ToString
   End Function
   ''' <summary>
   ''' Removes listed common English words, single letters and single digits from text, matched as
   ''' whole words regardless of case. Each match is replaced by a space together with up to one
   ''' whitespace character on each side. Whitespace runs are then collapsed and the result trimmed.
   ''' Example: The big car becomes big car.
   ''' </summary>
   Public Function StripNoiseWords(ByVal s As String) As String
      Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
      Dim sNew As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
      ' The replacements leave runs of spaces where words were, which this collapses before
      ' trimming.
      sNew = System.Text.RegularExpressions.Regex.Replace(sNew, "\s+", " ")
      Return sNew.Trim()
   End Function
#End Region

#Region " IDisposable Support "
   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Protected Overridable Sub Dispose(ByVal disposing As Boolean)
      ' Clears the cached record on the first call only. No connection is kept in a field, so the
      ' cache is the only instance state released.
      If Not Me.disposedValue Then
         DataObj = Nothing
      End If
      Me.disposedValue = True
   End Sub

   ' This code added by Visual Basic to correctly implement the disposable pattern.
   Public Sub Dispose() Implements IDisposable.Dispose
      ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
      Dispose(True)
      ' Tells the garbage collector not to run a finalizer for this object, since cleanup has
      ' already run.
      GC.SuppressFinalize(Me)
   End Sub
#End Region

End Class
