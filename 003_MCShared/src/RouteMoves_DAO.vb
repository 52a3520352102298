' Reads and writes rows of the RouteMoves table on SQL Server through ADO.NET, either on a
' connection each call opens itself or on the connection of a transaction the caller passes in.
' Single rows load into RouteMoveInfo objects and are saved and deleted through the AddRouteMove
' and DeleteRouteMove stored procedures, while UpdateDataTable writes a DataTable's pending rows
' in one batch. GetDataTable builds a select from lists of columns, Criteria and SortColumn
' entries, optionally paged through a Row_number common table expression, with Getfilters,
' GetSortQuery and GetSearchQuery supplying the SQL fragments and parameters. The indexed
' per-column properties read through LoadItem and update the database one column at a time.
' GetColumnName is the one map from EnumColumns to the column and parameter names that all of
' these share. Errors are logged, then reported by return value on the method's own connection, or
' mostly rethrown on a caller's transaction.
Imports System.Text.RegularExpressions
Imports System.Text
Imports System.Data.SqlClient
Imports Telerik.WinControls.UI

''' <summary>
''' Data access for the [RouteMoves] table. One RouteMoveInfo is cached in DataObj and shared by
''' every indexed property, and answers only for the Serial it holds. Methods that accept DBTrans run on that
''' transaction's connection and leave opening, committing and closing to the caller. Without
''' DBTrans they open and close their own connection.
''' </summary>
Public Class RouteMoves_DAO
    Inherits SoftexDAO
    Implements IDisposable


    Public Enum EnumColumns
        Movedate
        Client
        Route
        Supervisor
        Salesman
        Vehicle
        Driver
        Scode
        Servernow
        Routeremarks
        Opremarks
        Status
        Serial
        
        ''' <summary>
        ''' NoColumnName maps to an empty string and names no real column. In a filter it makes
        ''' Getfilters write no column, so the operation and value, or only a bracket, stand alone.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Cached record. It is set by LoadItem, updated by the property setters when it holds their
    ''' Serial, and read by the property getters. It is cleared only by Dispose.
    ''' </summary>
    Private DataObj As RouteMoveInfo = Nothing
    ''' <summary>
    ''' Set by the first Dispose call, so later calls skip clearing DataObj again.
    ''' </summary>
    Private disposedValue As Boolean = False
    ''' <summary>
    ''' Connection details go to the base class and no connection is opened here. Each method that
    ''' works on its own connection builds a new one from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub


    ''' <summary>
    ''' Reads one row by Serial on a connection of its own and takes no transaction. With
    ''' UpdateInternalObj False the result is returned but the cache is left alone. This lets a
    ''' caller look at another row without disturbing the record the properties are using.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As RouteMoveInfo
        Dim tmpObj As New RouteMoveInfo
        Using Conn As New SqlConnection(ConStr)
            Using com As New SqlCommand("select * from [RouteMoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                com.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Conn.Open()

                    Dim Reader As SqlDataReader = com.ExecuteReader()


                    ' Only the first row is read. When no row has this Serial, tmpObj keeps its
                    ' defaults, including Serial 0 and empty remarks, and is still returned and
                    ' cached. An absent row and a row of zeros therefore look alike, except
                    ' through Serial.
                    If Reader.Read() Then
                        tmpObj.Serial = Serial

                        ' Each column is checked for DBNull first, so a null leaves the field at
                        ' its default instead of failing the conversion. Integer columns go
                        ' through CInt, Servernow through CDate and the remarks through CStr.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Movedate))) Then tmpObj.Movedate = CInt(Reader(GetColumnName(EnumColumns.Movedate)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Client))) Then tmpObj.Client = CInt(Reader(GetColumnName(EnumColumns.Client)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Route))) Then tmpObj.Route = CInt(Reader(GetColumnName(EnumColumns.Route)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Supervisor))) Then tmpObj.Supervisor = CInt(Reader(GetColumnName(EnumColumns.Supervisor)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Salesman))) Then tmpObj.Salesman = CInt(Reader(GetColumnName(EnumColumns.Salesman)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Vehicle))) Then tmpObj.Vehicle = CInt(Reader(GetColumnName(EnumColumns.Vehicle)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Driver))) Then tmpObj.Driver = CInt(Reader(GetColumnName(EnumColumns.Driver)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then tmpObj.Scode = CInt(Reader(GetColumnName(EnumColumns.Scode)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then tmpObj.Servernow = CDate(Reader(GetColumnName(EnumColumns.Servernow)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Routeremarks))) Then tmpObj.Routeremarks = CStr(Reader(GetColumnName(EnumColumns.Routeremarks)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Opremarks))) Then tmpObj.Opremarks = CStr(Reader(GetColumnName(EnumColumns.Opremarks)))
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then tmpObj.Status = CInt(Reader(GetColumnName(EnumColumns.Status)))
                    End If
                    Reader.Close()
                    Reader = Nothing
                    Conn.Close()


                Catch ex As Exception
                    ' On any failure, including a failed open, the result is Nothing. With
                    ' UpdateInternalObj True that Nothing also replaces the cache, so the next
                    ' getter call loads again.
                    LogError(ex, " :: RouteMoves.LoadItem")
                    tmpObj = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then DataObj = tmpObj
        Return tmpObj
    End Function

    Public Function SaveData(ByVal Serial As Integer, ByVal Movedate As Integer, ByVal Client As Integer, ByVal Route As Integer, ByVal Supervisor As Integer, ByVal Salesman As Integer, ByVal Vehicle As Integer, ByVal Driver As Integer, ByVal Scode As Integer, ByVal Routeremarks As String, ByVal Opremarks As String, ByVal Status As Integer, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim tmpSaveInfo As New SaveResult
        Dim Conn As SqlConnection = Nothing
        Dim Trans_Outside As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            Trans_Outside = True
        End If

        Using com As New SqlCommand("AddRouteMove", Conn)
            com.CommandType = CommandType.StoredProcedure
            With com.Parameters
                .AddWithValue("@" + GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" + GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" + GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" + GetColumnName(EnumColumns.Route), Route)
                .AddWithValue("@" + GetColumnName(EnumColumns.Supervisor), Supervisor)
                .AddWithValue("@" + GetColumnName(EnumColumns.Salesman), Salesman)
                .AddWithValue("@" + GetColumnName(EnumColumns.Vehicle), Vehicle)
                .AddWithValue("@" + GetColumnName(EnumColumns.Driver), Driver)
                .AddWithValue("@" + GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" + GetColumnName(EnumColumns.Routeremarks), Routeremarks)
                .AddWithValue("@" + GetColumnName(EnumColumns.Opremarks), Opremarks)
                .AddWithValue("@" + GetColumnName(EnumColumns.Status), Status)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' The command joins the caller's transaction only when one was given. SqlClient
            ' refuses to run a command on a connection with a pending transaction unless the
            ' command carries that transaction.
            If Trans_Outside Then
                com.Transaction = DBTrans
            End If
            Try
                If Not Trans_Outside Then
                    Conn.Open()
                End If
                com.ExecuteNonQuery()
                If Serial = 0 Then
                    Serial = CInt(com.Parameters("@newcode").Value)
                End If
                If Not Trans_Outside Then
                    Conn.Close()
                End If

                tmpSaveInfo.Finish(Serial, Result.Success, "")


            Catch ex As SqlException
                LogError(ex, " ::RouteMoves.SaveData")

                ' 2601 is SQL Server's error for a duplicate key in a unique index; it is reported
                ' as SavedBefore and everything else as Error_, both with serial 0. Unlike
                ' DeleteItem, these catch blocks do not rethrow, even on the caller's transaction.
                ' The caller has to check the result before committing.
                If ex.Number = 2601 Then
                    tmpSaveInfo.Finish(0, Result.SavedBefore, "")
                Else
                    tmpSaveInfo.Finish(0, Result.Error_, "")
                End If

            Catch ex As Exception
                LogError(ex, " ::RouteMoves.SaveData")
                tmpSaveInfo.Finish(0, Result.Error_, "")
            Finally
                ' The connection is disposed here only when this call created it. A transaction's
                ' connection stays open for the caller's later steps and commit.
                If Not Trans_Outside Then
                    Conn.Dispose()
                End If
            End Try
        End Using
        Return tmpSaveInfo
    End Function
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As EnumDeleteRouteMove
        ' Nothing for this enum is Error_, its first member, so the result stays Error_ unless the
        ' procedure reports "1".
        Dim tmpDeleteResult As EnumDeleteRouteMove = Nothing
        Dim Conn As SqlConnection = Nothing

        Dim Trans_Outside As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            Trans_Outside = True
        End If

        Using com As New SqlCommand("DeleteRouteMove", Conn)
            com.CommandType = CommandType.StoredProcedure

            With com.Parameters
                ' If the procedure leaves @errtxt unset its value is DBNull. ToString turns that
                ' into an empty string, which counts as failure.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If Trans_Outside Then
                    com.Transaction = DBTrans
                Else
                    Conn.Open()
                End If

                com.ExecuteNonQuery()

                If Not Trans_Outside Then
                    Conn.Close()
                End If

                ' Output parameter values stay on the command after the connection is closed, so
                ' reading @errtxt after Close still sees the procedure's text.
                Dim Message As String = com.Parameters("@errtxt").Value.ToString()

                If Message = "1" Then
                    tmpDeleteResult = EnumDeleteRouteMove.Success
                ElseIf Trans_Outside Then
                    ' This throw lands in the Catch just below, which logs it and throws again.
                    ' The caller sees a new Exception with no message, not this one.
                    Throw New Exception
                End If
            Catch ex As Exception
                LogError(ex, " ::RouteMoves.DeleteItem")
                If Trans_Outside Then
                    Throw New Exception
                End If
                tmpDeleteResult = EnumDeleteRouteMove.Error_

            Finally
                If Not Trans_Outside Then
                    Conn.Dispose()
                End If
            End Try
        End Using
        Return tmpDeleteResult
    End Function


    ''' <summary>
    ''' Error_ is 0 and Success 1; callers compare against Success, so any other value means
    ''' failure.
    ''' </summary>
    Public Enum EnumDeleteRouteMove
        Error_
        Success
    End Enum
    ''' <summary>
    ''' Deletes each serial in list order, all or nothing. Without a transaction it opens one and
    ''' passes it to DeleteItem, which then throws on the first failure; the catch rolls back
    ''' everything deleted so far and returns False. With the caller's transaction it leaves commit
    ''' and rollback to the caller and rethrows a plain Exception on failure. An empty list commits
    ''' an empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim Conn As SqlConnection = Nothing
        Dim Trans_Outside As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            Trans_Outside = True
        End If
        Try
            If Not Trans_Outside Then
                Conn.Open()
                ' DBTrans is ByRef, so a variable the caller passed in as Nothing holds this
                ' internal transaction during the call. It is set back to Nothing when finished.
                DBTrans = Conn.BeginTransaction
            End If
            For Each item In Serials
                ' The transaction is passed on every call, so DeleteItem treats it as outside and
                ' throws on failure rather than returning Error_.
                If DeleteItem(item, DBTrans) <> EnumDeleteRouteMove.Success Then
                    Throw New Exception
                End If
            Next
            ' Commit happens only when this call opened the transaction; otherwise the deletes
            ' stay pending in the caller's transaction.
            If Not Trans_Outside Then
                DBTrans.Commit()
                DBTrans = Nothing
                Conn.Close()
            End If
            result = True


        Catch ex As Exception
            LogError(ex, " ::RouteMoves.DeleteSomeItems")
            result = False
            ' Inside the caller's transaction nothing is rolled back here. The thrown Exception
            ' carries neither message nor inner exception, so the cause goes only to LogError.
            If Trans_Outside Then
                Throw New Exception
            Else
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Conn.Dispose()
            End If

        End Try

        Return result
    End Function
    ''' <summary>
    ''' One condition for Getfilters. ConditionType joins it to the conditions before it, while
    ''' ContainsType joins the words inside a Contains search string. Position adds a single bracket
    ''' before or after this condition, so a bracketed group opens on its first Criteria and closes
    ''' on its last.
    ''' </summary>
    Public Class Criteria

        ''' <summary>
        ''' Nothing gives Movedate here, the first EnumColumns member, not an empty column; use
        ''' NoColumnName for a condition without a column.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As SoftexDAO.EnumDataType = Nothing
        ''' <summary>
        ''' Its runtime type must fit DataType: a List(Of Integer) for ListOfInteger, a RangeInfo
        ''' for RangeValues, and something CInt accepts for Int. For Txt it is converted with
        ''' ToString; other types are sent as a parameter value.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As SoftexDAO.EnumOperation = Nothing
        Public ConditionType As SoftexDAO.EnumCondition_And_Or = Nothing
        Public Position As SoftexDAO.EnumConditionPosition = Nothing
        Public ContainsType As SoftexDAO.EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The defaults make a plain condition: joined with and, no brackets, and the words of a
        ''' Contains search joined with And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, Optional ByVal CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>
    ''' Selects the serials matching Filters, then deletes them through the list overload, with both
    ''' steps on DBTrans when given. If the select returned no tables, the method returns False
    ''' without deleting anything. No matching rows gives an empty list, which deletes nothing and
    ''' returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim tmpCols As New List(Of EnumColumns)
        tmpCols.Add(EnumColumns.Serial)
        Dim tmpSerials As New List(Of Integer)

        ' Only the Serial column is requested and Filters pass straight through, so the same
        ' Criteria that list rows also choose what is deleted.
        Dim Ds As DataSet = GetDataTable(tmpCols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            tmpSerials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(tmpSerials, DBTrans) Then
            result = True
        End If
        Return result
    End Function


    ''' <summary>
    ''' One entry of an order by: Column is written in brackets, followed by desc when IsDesc is
    ''' set. Entries apply in list order.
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
    ''' Builds one select over RouteMoves from Cols, Filters, sorting, grouping and optional paging,
    ''' then fills a DataSet whose tables are renamed d0, d1 and so on. Example: Cols {Serial,
    ''' Route}, no filters, ResultsCount 10 and sort Route descending give "select  top 10
    ''' Serial,Route From [RouteMoves] where Serial&lt;&gt;0  order by [Route] desc". Cols must not
    ''' be empty. A fill failure on its own connection is logged and the DataSet returned as filled
    ''' so far; on a transaction it throws.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As System.Data.DataSet
        Dim sb As New System.Text.StringBuilder
        Dim PList As List(Of SqlClient.SqlParameter) = New List(Of SqlClient.SqlParameter)
        Dim Between_ As Boolean = False

        ' Paging is on only when RowNumber is given and enabled. The select is then wrapped in a
        ' common table expression named tbl that adds a RowNumber column, and a second query
        ' counts tbl's rows.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            Between_ = True
        End If
        With sb
            If Between_ Then
                .Append("with tbl as (select ")
            Else

                .Append("select ")
                ' Without paging, a ResultsCount above 0 adds top here. With paging it goes on the
                ' outer select instead, after the row range.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            For Each col In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If Between_ Then

                .Append("Row_number() over ( order by ")
                Dim OrderByisSet As Boolean = True

                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' so only the column list goes inside over(...). With RandomResults the
                        ' list ends in newid(), so equal sort values are numbered in random order.
                        ' RandomResults without sort columns does not affect numbering.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        OrderByisSet = False
                    End If
                Else
                    OrderByisSet = False
                End If

                ' With no sort columns, rows are numbered by serial, unless a group by leaves serial
                ' out; then the first column, which is grouped, numbers them.
                If Not OrderByisSet Then
                    Dim colnames() = [Enum].GetNames(GetType(EnumColumns))
                    For x = 0 To colnames.Length - 1
                        If colnames(x).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderByisSet = True
                            Exit For
                        End If
                    Next
                    If Not OrderByisSet Then
                        .Append(GetColumnName(Cols(0)))
                    End If

                End If
                .Append(") as 'RowNumber'")
            Else

                ' Without paging, the trailing comma after the last column is removed. With paging
                ' that comma stays, because Row_number follows it.
                .Remove(.Length - 1, 1)
            End If
            
            ' The fixed condition Serial<>0 gives every filter something to join to, since
            ' Getfilters starts each condition with and or or. It also leaves out any row whose
            ' Serial is 0.
            .Append(" From [RouteMoves] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")


            ' Text, range and other values become parameters added to PList. Integers are
            ' written into the SQL text.
            .Append(Getfilters(Filters, PList))

            ' Columns are grouped in list order. SQL Server rejects a selected column that is
            ' neither grouped nor aggregated, so Cols must then hold only grouped columns.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not Between_ Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' tmpstr captures everything up to and including ")select ", the whole tbl
                ' definition, so the count query after the semicolon can repeat it. Example with
                ' Cols {Serial}, rows 11 to 20 and no sort: "with tbl as (select
                ' Serial,Row_number() over ( order by serial) as 'RowNumber' From [RouteMoves]
                ' where Serial<>0 )select  * from tbl where RowNumber between 11 and 20 order by
                ' RowNumber;". That query is followed by the same tbl definition ending in "select
                ' count(*) as RowsCount from tbl".
                Dim tmpstr As String = .ToString()
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")

                If RowNumber.Enable Then
                    ' The bounds are converted with CInt and written into the text. between is
                    ' inclusive at both ends, so 11 and 20 return up to ten rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The count runs over the whole filtered set, ignoring the range and top. It
                ' arrives as the second table, d1, with one row and the column RowsCount.
                .Append(";").Append(tmpstr).Append(" count(*) as RowsCount from tbl")
                tmpstr = Nothing
            End If

        End With

        

        Dim tmpds As New System.Data.DataSet("D")

        Dim Conn As SqlConnection = Nothing

        ' The transaction's connection is used as it stands and is neither opened nor closed here.
        ' SqlDataAdapter.Fill opens and closes a closed connection itself, which covers the
        ' own-connection case.
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
        End If

        Using com As New SqlClient.SqlCommand(sb.ToString, Conn)
            sb = Nothing
            ' The collected parameters move onto the command. Getfilters made their names unique
            ' by appending the list count, so no two names collide.
            If PList.Count > 0 Then
                For Each item In PList
                    com.Parameters.Add(item)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then com.Transaction = DBTrans

            Using da As New System.Data.SqlClient.SqlDataAdapter(com)
                Try
                    da.Fill(tmpds)

                    ' Tables come back in query order and are renamed d0, d1. With paging, d0
                    ' holds the page and d1 the count; without paging only d0 exists.
                    For tableIndex As Integer = 0 To tmpds.Tables.Count - 1
                        tmpds.Tables(tableIndex).TableName = "d" & tableIndex
                    Next
                Catch ex As Exception
                    LogError(ex, " ::RouteMoves.GetDataTable")
                    ' With a caller transaction the error is rethrown with the full original text
                    ' as its message, leaving rollback to the caller. Without one, the caller gets
                    ' back only what Fill loaded, possibly no table at all.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using

        End Using
        Return tmpds
    End Function
    ''' <summary>
    ''' Builds an order by clause from the sort list, adding newid() for random order. Example:
    ''' [Route desc, Serial] with RandomResults gives " order by [Route] desc,[Serial],newid()". No
    ''' sort columns with RandomResults gives " order by newid() ", and neither gives an empty
    ''' string, so no clause is written.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sb As New StringBuilder
        With sb
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each item In SortCols
                    .Append("[").Append(GetColumnName(item.Column)).Append("]").Append(IIf(item.IsDesc, " desc", "")).Append(",")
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
        Dim sb As New System.Text.StringBuilder

        If Not IsNothing(Filters) Then
            With sb
                Dim PassConditionValidationToIncludeThisRow As Boolean = True

                PassConditionValidationToIncludeThisRow = True

                For Each item In Filters
                    PassConditionValidationToIncludeThisRow = True
                    ' A RangeValues filter whose RangeInfo is disabled is skipped whole, connector
                    ' and brackets included. Brackets must therefore still balance among the
                    ' filters that remain.
                    If item.DataType = SoftexDAO.EnumDataType.RangeValues AndAlso Not IsNothing(item.KeyValue) Then
                        PassConditionValidationToIncludeThisRow = (CType(item.KeyValue, SoftexDAO.RangeInfo)).Enable
                    End If
                    If PassConditionValidationToIncludeThisRow Then
                        ' Empty_ writes no connector, so the fragment is joined directly onto the
                        ' text before it.
                        Select Case item.ConditionType
                            Case SoftexDAO.EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case SoftexDAO.EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case SoftexDAO.EnumCondition_And_Or.Empty_
                        End Select

                        ' OpenBracket writes "(" before this condition and CloseBracket writes ")"
                        ' after it, one per Criteria; any other position writes neither.
                        Select Case item.Position
                            Case SoftexDAO.EnumConditionPosition.OpenBracket
                               .Append("(")
                        End Select

                        Select Case item.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(GetOperation(item.Operation)).Append("(")
                        End Select

                        Select Case item.ColName
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(item.ColName))
                        End Select


                        ' For Contains, the column and the search text are separated by a comma as
                        ' two arguments. NO_Operation writes nothing between column and value, and
                        ' every other operation writes its text from GetOperation.
                        Select Case item.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(", ")
                            Case SoftexDAO.EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(item.Operation))
                        End Select


                        Select Case item.DataType
                            Case SoftexDAO.EnumDataType.Txt
                                Dim TxtParamName As String = "@" & GetColumnName(item.ColName) & PList.Count
                                Select Case item.Operation
                                    Case SoftexDAO.EnumOperation.Contains

                                        ' A Contains value is rewritten by GetSearchQuery into a
                                        ' search condition, with its words joined per
                                        ' ContainsType. Other operations send the text as it is.
                                        PList.Add(New SqlParameter(TxtParamName, GetSearchQuery(item.KeyValue.ToString, item.ContainsType)))
                                    Case Else

                                        PList.Add(New SqlParameter(TxtParamName, item.KeyValue.ToString))
                                End Select
                                ' The placeholder is "@" plus the column name and the parameter's
                                ' place in the list, the same name as the parameter added above, so
                                ' two Txt filters on one column get two names.
                                .Append(TxtParamName)
                            Case SoftexDAO.EnumDataType.ListOfInteger

                                ' The integers are turned into text by GetSerialsStrFromList and
                                ' written into the SQL itself, not sent as parameters.
                                .Append(GetSerialsStrFromList(CType(item.KeyValue, List(Of Integer))))
                            Case SoftexDAO.EnumDataType.Int
                                ' An Int value is converted with CInt and written into the text. A
                                ' KeyValue that CInt cannot convert raises an exception before any
                                ' SQL is run.
                                .Append(CInt(item.KeyValue))
                            Case SoftexDAO.EnumDataType.RangeValues
                                If PassConditionValidationToIncludeThisRow Then
                                    Dim tmpInfo As SoftexDAO.RangeInfo = CType(item.KeyValue, SoftexDAO.RangeInfo)
                                    ' The bounds go in as two parameters, "@From And @To", to
                                    ' follow the range operation's text.
                                    PList.Add(New SqlParameter("@" & GetColumnName(item.ColName) & PList.Count, tmpInfo.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(item.ColName) & PList.Count, tmpInfo.ToValue))
                                    sb.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    tmpInfo = Nothing
                                End If
                            ' No_DATA writes no value and adds no parameter.
                            Case SoftexDAO.EnumDataType.No_DATA

                            Case Else
                                ' Any other data type sends KeyValue as a parameter.
                                PList.Add(New SqlParameter("@" & GetColumnName(item.ColName) & PList.Count, item.KeyValue))
                                .Append(PList(PList.Count - 1).ParameterName)
                        End Select


                        Select Case item.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case item.Position
                            Case SoftexDAO.EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If

        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes common English words, single letters and digits from s, then tidies the spaces. Each
    ''' match, with at most one space on each side, becomes one space; whitespace runs then collapse
    ''' to one and the ends are trimmed. Example: "Out of the blue" loses Out, of and the, leaving
    ''' "blue". "thence" stays whole, because each listed word must stand between word boundaries.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String

        Dim noisewords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|" _
  + "but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|" _
  + "much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|" _
  + "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|" _
  + "a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' IgnoreCase lets the lowercase list match words in any case, such as "The" or "AND".
        Dim NoNoiseWords = System.Text.RegularExpressions.Regex.Replace(s, noisewords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)

        ' A match takes at most one space on each side, so removing words leaves double spaces.
        ' This pass collapses any whitespace run, tabs and newlines included, to a single space.
        NoNoiseWords = System.Text.RegularExpressions.Regex.Replace(NoNoiseWords, "\s+", " ")

        Return NoNoiseWords.Trim()

    End Function
    ''' <summary>
    ''' Rewrites a search phrase for a Contains condition. Words outside quotes are joined with And
    ''' or Or per ContainsType, words inside a quoted phrase are joined with near, and the quote
    ''' marks stay where they are. Example: the input "big red" car, quotes included, splits into
    ''' three tokens and comes out as "big near red" And car.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_) As String
        Dim tmpsb As New StringBuilder
        Dim tmpStrArr() As String
        ' Splits on spaces, dropping the empty tokens left by repeated, leading or trailing spaces.
        tmpStrArr = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim index As Integer = 0
        Dim LastQ As Boolean = False
        With tmpsb
            While index < tmpStrArr.Length
                If index <> 0 Then
                    If LastQ Then
                        ' A token that is a bare quote mark is not separated from its neighbour
                        ' inside a phrase. The three tokens of " big " therefore come out as
                        ' "big", quotes attached.
                        If Not tmpStrArr(index - 1) = """" And Not tmpStrArr(index) = """" Then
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
                ' A token holding an odd number of quotes opens or closes a phrase. The check runs after the
                ' separator is written, so the token that opens the phrase is still joined by
                ' And/Or.
                If (tmpStrArr(index).Length - tmpStrArr(index).Replace("""", "").Length) Mod 2 = 1 Then
                    If LastQ Then
                        LastQ = False
                    Else
                        LastQ = True
                    End If
                End If
                tmpsb.Append(tmpStrArr(index))
                index += 1
            End While
        End With
        Return tmpsb.ToString
    End Function


    ''' <summary>
    ''' Plain holder of one row, filled by LoadItem, GetListDataObj or GetObject. Fields not read
    ''' from the database keep their defaults: 0 for numbers, Date's default for Servernow and empty
    ''' strings for the remarks. A zero therefore cannot be told apart from a null column or an
    ''' unselected one.
    ''' </summary>
    Public Class RouteMoveInfo
        Public Movedate As Integer
        Public Client As Integer
        Public Route As Integer
        Public Supervisor As Integer
        Public Salesman As Integer
        Public Vehicle As Integer
        Public Driver As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Routeremarks As String = ""
        Public Opremarks As String = ""
        Public Status As Integer
        Public Serial As Integer
    End Class

    ''' <summary>
    ''' Writes a DataTable's pending changes to RouteMoves in row order, all in one transaction.
    ''' Added rows are inserted with the listed Columns and get their new identity in the Serial
    ''' column; Modified rows are updated by PrimaryColumn; Deleted rows go through DeleteItem;
    ''' Unchanged and Detached rows are skipped. The table needs a column for every entry in
    ''' Columns, for PrimaryColumn and for Serial. RowState is not reset here, and serials written
    ''' into Added rows remain even after a rollback.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Boolean
        ' UpdateStr holds the insert statement and InsertStr the update. With Columns {Route,
        ' Status} and PrimaryColumn Serial they become "Insert Into RouteMoves ([Route],[Status])
        ' values (@Route,@Status); set @newcode=@@identity" and "Update RouteMoves set
        ' Route=@Route,Status=@Status where Serial=@Serial".
        Dim UpdateStr As New StringBuilder("Insert Into RouteMoves (")
        Dim Result As Boolean
        Dim InsertStr As New StringBuilder("Update RouteMoves set ")
        Dim ValuesStr As New StringBuilder
        For Each col In Columns
            UpdateStr.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If ValuesStr.Length <> 0 Then ValuesStr.Append(",")
            ValuesStr.Append("@").Append(GetColumnName(col))
            InsertStr.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        UpdateStr.Remove(UpdateStr.Length - 1, 1)
        ' @@identity is the last identity value created on this session in any scope; it comes
        ' back through the output @newcode.
        UpdateStr.Append(") values (").Append(ValuesStr.ToString).Append("); set @newcode=@@identity")
        ValuesStr = Nothing
        InsertStr.Remove(InsertStr.Length - 1, 1)
        InsertStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Conn As SqlConnection = Nothing

        Dim Trans_Outside As Boolean = False
        If IsNothing(DBTrans) Then
            Conn = New SqlConnection(ConStr)
        Else
            Conn = DBTrans.Connection
            Trans_Outside = True
        End If

        Using com As New SqlClient.SqlCommand("", Conn)
            Try
                ' With its own transaction the rows are written all or none. The batch's
                ' DeleteItem calls join it, so they throw on failure instead of returning Error_.
                If Not Trans_Outside Then
                    Conn.Open()
                    DBTrans = Conn.BeginTransaction()
                End If
                com.Transaction = DBTrans
                ' Rows are handled in the table's order, one statement each, on one command whose
                ' text and parameters are reset for every row.
                For Each Row As DataRow In Tablex.Rows

                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                com.CommandText = UpdateStr.ToString
                            Else
                                com.CommandText = InsertStr.ToString
                            End If
                            With com.Parameters
                                .Clear()
                                For Each col In Columns
                                    ' Each value comes from the row's current version under the
                                    ' column's name. A DBNull cell is sent as SQL NULL by
                                    ' AddWithValue.
                                    .AddWithValue("@" + GetColumnName(col), Row(GetColumnName(col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" + GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            com.ExecuteNonQuery()
                            ' RowState is still Added after execution, since nothing here changes
                            ' it. The new serial is stored in the Serial column whatever
                            ' PrimaryColumn is.
                            If Row.RowState = DataRowState.Added Then
                                Row(GetColumnName(EnumColumns.Serial)) = com.Parameters("@newcode").Value

                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so the key comes from
                            ' its original version. DeleteItem takes a serial, so the row's own
                            ' Serial is passed, whatever PrimaryColumn is. Passing DBTrans makes
                            ' DeleteItem throw on failure, which aborts the whole batch.
                            DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), Data.DataRowVersion.Original)), DBTrans)
                    End Select
                Next

                If Not Trans_Outside Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Conn.Close()
                End If
                Result = True


            Catch ex As Exception
                LogError(ex, " ::RouteMoves.UpdateDataTable")
                Result = False
                ' Inside a caller transaction the original exception is only logged. A plain
                ' Exception is thrown and rollback is left to the caller.
                If Trans_Outside Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Conn.Dispose()
                End If
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Builds a RouteMoveInfo from the values given, without touching the database or the cache.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer, ByVal Client As Integer, ByVal Route As Integer, ByVal Supervisor As Integer, ByVal Salesman As Integer, ByVal Vehicle As Integer, ByVal Driver As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Routeremarks As String, ByVal Opremarks As String, ByVal Status As Integer, ByVal Serial As Integer) As RouteMoveInfo
        Dim tmpObj As New RouteMoveInfo() With
        {
            .Movedate = Movedate,
            .Client = Client,
            .Route = Route,
            .Supervisor = Supervisor,
            .Salesman = Salesman,
            .Vehicle = Vehicle,
            .Driver = Driver,
            .Scode = Scode,
            .Servernow = Servernow,
            .Routeremarks = Routeremarks,
            .Opremarks = Opremarks,
            .Status = Status,
            .Serial = Serial
        }
        Return tmpObj
    End Function

    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Movedate. The setter runs a one-column
    ''' update keyed by Serial, with Serial written into the SQL as an integer and the value sent as
    ''' a parameter. UpdateDB False skips the database and changes only the cache. A Serial with no
    ''' row updates nothing and raises no error.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' The getter returns the cached record's value when it holds the Serial passed.
            ' Otherwise Serial is loaded, and that load then becomes the cache. If the load
            ' fails, LoadItem returns Nothing and this line throws.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Movedate
            Return CheckLoaded(LoadItem(Serial), Serial).Movedate
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Movedate)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        ' Inside a transaction the failure is rethrown without logging, carrying the
                        ' cause, so the caller can roll back. On its own connection it is logged and
                        ' then thrown, so the cache below is not touched.
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Movedate")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' The cache is updated only after a database write that worked or was skipped, and only
            ' when it holds this Serial; otherwise the next getter loads the row.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Movedate = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate. Each getter call for a Serial other than the cached one runs
    ''' LoadItem and replaces the cache, so reading two rows in turn costs one query per call.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Client
            Return CheckLoaded(LoadItem(Serial), Serial).Client
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Client)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Client")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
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
    ''' UpdateInternalObj False still writes the database, but a cached copy of this Serial keeps
    ''' the old Route. Later getters return the old value until the next LoadItem.
    ''' </summary>
    Public Property Route(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Route
            Return CheckLoaded(LoadItem(Serial), Serial).Route
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Route)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Route")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Route = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The setter's DBTrans is ByVal and it never opens a transaction of its own. Without one, each
    ''' set is a separate statement that SQL Server commits on its own.
    ''' </summary>
    Public Property Supervisor(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Supervisor
            Return CheckLoaded(LoadItem(Serial), Serial).Supervisor
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Supervisor)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Supervisor")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Supervisor = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' A failed update throws in both cases, with the database error as inner exception. A caller
    ''' changing several fields without DBTrans can leave the earlier ones saved.
    ''' </summary>
    Public Property Salesman(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Salesman
            Return CheckLoaded(LoadItem(Serial), Serial).Salesman
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Salesman)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Salesman")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Salesman = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setting a value for a Serial that is not cached does not load that row. The cache keeps the
    ''' other row and only the database changes.
    ''' </summary>
    Public Property Vehicle(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Vehicle
            Return CheckLoaded(LoadItem(Serial), Serial).Vehicle
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Vehicle)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Vehicle")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Vehicle = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' When a getter's LoadItem fails, LoadItem stores Nothing in the cache, so the next getter
    ''' call for any Serial queries again.
    ''' </summary>
    Public Property Driver(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Driver
            Return CheckLoaded(LoadItem(Serial), Serial).Driver
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Driver)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Driver")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Driver = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The getters ignore DBTrans, and one that has to load does so through LoadItem on a new
    ''' connection. After a set inside a transaction, only a cached copy of this Serial reflects the
    ''' new value.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Scode)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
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
    ''' Date-valued. SaveData has no parameter for it, so among these methods only this setter and
    ''' UpdateDataTable write it. LoadItem reads it with CDate, and a null column gives Date's
    ''' default value.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Servernow)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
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
    ''' String-valued. A null column loads as the empty string from RouteMoveInfo, so a row loaded
    ''' from the database never yields Nothing here, unless a setter stored Nothing in the cache.
    ''' </summary>
    Public Property Routeremarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Routeremarks
            Return CheckLoaded(LoadItem(Serial), Serial).Routeremarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Routeremarks)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Routeremarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Routeremarks = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The value goes to the command through AddWithValue, so its SQL type follows the .NET String:
    ''' nvarchar, sized from the value's length.
    ''' </summary>
    Public Property Opremarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Opremarks
            Return CheckLoaded(LoadItem(Serial), Serial).Opremarks
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Opremarks)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Opremarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Opremarks = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer-valued like most of the others. No range check is made here, so any Integer the
    ''' column accepts is written as given.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As System.Data.SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColumnName = GetColumnName(EnumColumns.Status)
                Dim InsertStr As New StringBuilder("Update RouteMoves set ")
                InsertStr.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Conn As SqlConnection = Nothing

                Dim Trans_Outside As Boolean = False
                If IsNothing(DBTrans) Then
                    Conn = New SqlConnection(ConStr)
                Else
                    Conn = DBTrans.Connection
                    Trans_Outside = True
                End If

                Using com As New SqlClient.SqlCommand(InsertStr.ToString, Conn)
                    InsertStr = Nothing
                    com.Parameters.AddWithValue("@" + ColumnName, value)
                    Try
                        If Trans_Outside Then
                            com.Transaction = DBTrans
                        Else
                            Conn.Open()
                        End If
                        com.ExecuteNonQuery()

                        If Not Trans_Outside Then
                            Conn.Close()
                        End If

                    Catch ex As Exception
                        If Trans_Outside Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::RouteMoves.Status")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not Trans_Outside Then
                            Conn.Dispose()
                        End If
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
    ''' The single source of column text for the select, where, order by and group by clauses, the
    ''' update statements and the parameter names here. Names come back without brackets, and
    ''' callers add brackets where they need them.
    ''' </summary>
    Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate : Return "Movedate"
            Case EnumColumns.Client : Return "Client"
            Case EnumColumns.Route : Return "Route"
            Case EnumColumns.Supervisor : Return "Supervisor"
            Case EnumColumns.Salesman : Return "Salesman"
            Case EnumColumns.Vehicle : Return "Vehicle"
            Case EnumColumns.Driver : Return "Driver"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Routeremarks : Return "Routeremarks"
            Case EnumColumns.Opremarks : Return "Opremarks"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Serial : Return "Serial"
            ' The empty name lets Getfilters write a condition with no column.
            Case EnumColumns.NoColumnName : Return ""
            ' Reached only by a value outside the declared members. It returns that value's text,
            ' which for an undefined value is its number.
            Case Else
                Return Col.ToString()
        End Select
    End Function

    ''' <summary>
    ''' Runs GetDataTable and copies each row into a RouteMoveInfo, filling only the fields named in
    ''' Cols; Serial is filled only when Cols includes it. RandomResults is always False here. With
    ''' paging, only the page table d0 is read and its RowNumber column is ignored. Nothing means
    ''' failure, while an empty list means no rows matched.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of RouteMoveInfo)
        Dim List As New List(Of RouteMoveInfo)
        Try

            ' If GetDataTable returned no table, Tables(0) throws here and the catch below turns
            ' that into a Nothing result.
            For Each row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim tmpObj As New RouteMoveInfo
                ' Each cell is read by column name, so the order of Cols does not matter; a null
                ' cell leaves the field's default.
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Movedate
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Movedate = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Client
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Client = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Route
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Route = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Supervisor
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Supervisor = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Salesman
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Salesman = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Vehicle
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Vehicle = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Driver
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Driver = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Scode
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Scode = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Servernow = CDate(row(GetColumnName(col)))
                        Case EnumColumns.Routeremarks
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Routeremarks = CStr(row(GetColumnName(col)))
                        Case EnumColumns.Opremarks
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Opremarks = CStr(row(GetColumnName(col)))
                        Case EnumColumns.Status
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Status = CInt(row(GetColumnName(col)))
                        Case EnumColumns.Serial
                            If Not IsDBNull(row(GetColumnName(col))) Then tmpObj.Serial = CInt(row(GetColumnName(col)))
                    End Select
                Next
                List.Add(tmpObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: RouteMoves.GetListDataObj")
            List = Nothing
        End Try
        Return List
    End Function

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cache is released, since the class holds no open connection between calls. A
        ' getter called after Dispose still works; it loads and caches again.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change or add Overridable to these methods.
    ' Put cleanup code in Dispose(ByVal disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


End Class
