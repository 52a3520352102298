Imports Microsoft.VisualBasic
Imports System
Imports System.Collections.Generic
Imports System.Data
Imports System.Data.Sql
Imports System.Data.SqlClient
Imports System.Text

''' <summary>
''' One instance is bound to one connection string and database name through the base constructor,
''' and it holds at most one cached route at a time; Dispose only drops that cache.
''' </summary>
Public Class Routes_DAO
    Inherits SoftexDAO
    Implements IDisposable


    ''' <summary>
    ''' Each member maps to a column of the Routes table through GetColumnName, and the same name,
    ''' with "@" in front, names the SQL parameters. NoColumnName maps to an empty string and lets a
    ''' filter leave the column out.
    ''' </summary>
    Enum EnumColumns
        Name
        Serial
        Scode
        Servernow
        Supervisor
        Remarks
        Status
        Branch
        NoColumnName
    End Enum
    ''' <summary>
    ''' Error_ is the first member, so it is also the value of a freshly created EnumDeleteRoute;
    ''' DeleteItem returns it unless the procedure reports success.
    ''' </summary>
    Enum EnumDeleteRoute
        Error_
        Success
    End Enum

    ''' <summary>
    ''' One row of Routes. The string fields start as "" and the others at their type defaults, so a
    ''' NULL column, or a column left out of a query, keeps that default instead of Nothing.
    ''' </summary>
    Public Class RouteInfo

        Public Name As String = ""
        Public Serial As Integer
        Public Scode As Integer
        Public Servernow As Date
        Public Supervisor As Integer
        Public Remarks As String = ""
        Public Status As Integer
        Public Branch As Integer
    End Class

    ''' <summary>
    ''' One condition of a WHERE clause; Getfilters turns a list of these, in order, into SQL text
    ''' and parameters.
    ''' </summary>
    Public Class Criteria

        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' Declared without a type, so it is Object. What it must hold depends on DataType: a
        ''' RangeInfo for RangeValues, a list for ListOfInteger, something CInt accepts for Int, and
        ''' text for Txt.
        ''' </summary>
        Public KeyValue = New Object
        Public Operation As EnumOperation
        ''' <summary>
        ''' The connector Getfilters writes before this condition. Because every query already
        ''' starts with "where Serial&lt;&gt;0 ", the first filter also needs And_ or OR_ to give
        ''' valid SQL.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or
        ''' <summary>
        ''' OpenBracket writes "(" before the condition and CloseBracket writes ")" after it, so a
        ''' group of conditions opens on its first Criteria and closes on its last.
        ''' </summary>
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' Only used by Contains filters, where GetSearchQuery joins the search words with " And "
        ''' or " Or " according to this value.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub

        ''' <summary>
        ''' By default a condition is joined with " and ", has no bracket, and joins Contains words
        ''' with " And ".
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

    ''' <summary>
    ''' One entry of an ORDER BY list; GetSortQuery writes the column in square brackets, adding "
    ''' desc" when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' This is the one cached route shared by all field properties. The getters use it only for
    ''' the Serial it holds.
    ''' </summary>
    Dim DataObj As RouteInfo = Nothing
    ''' <summary>
    ''' Only hands the connection string and database name to the base class; no connection is
    ''' opened here.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    ''' <summary>
    ''' Reads the row whose Serial matches, copying each non-NULL column into a new RouteInfo. When
    ''' no row matches, the result is not Nothing but a RouteInfo with Serial 0 and default fields;
    ''' when the query throws, the result is Nothing. The per-column property getters call this on a
    ''' cache miss.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As RouteInfo
        Dim retObj As New RouteInfo
        Using Con As New SqlClient.SqlConnection(ConStr)
            ' The column name comes from GetColumnName and the serial goes in as a parameter, so
            ' only the value varies between calls.
            Using cmd As New SqlClient.SqlCommand("select * from [Routes] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                    ' Only the first row read is used; any further matching rows are ignored.
                    If dr.Read Then
                        ' Serial is copied from the argument, not from the row, and only when a
                        ' row was read, so a miss leaves it at 0.
                        retObj.Serial = Serial
                        ' Each column is tested for DBNull before assignment; assigning DBNull to
                        ' a String, Integer or Date field would throw and send the whole load to
                        ' the Catch.
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Name))) Then
                            retObj.Name = dr.Item(GetColumnName(EnumColumns.Name))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Scode))) Then
                            retObj.Scode = dr.Item(GetColumnName(EnumColumns.Scode))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Servernow))) Then
                            retObj.Servernow = dr.Item(GetColumnName(EnumColumns.Servernow))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Supervisor))) Then
                            retObj.Supervisor = dr.Item(GetColumnName(EnumColumns.Supervisor))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Remarks))) Then
                            retObj.Remarks = dr.Item(GetColumnName(EnumColumns.Remarks))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Status))) Then
                            retObj.Status = dr.Item(GetColumnName(EnumColumns.Status))
                        End If
                        If Not IsDBNull(dr.Item(GetColumnName(EnumColumns.Branch))) Then
                            retObj.Branch = dr.Item(GetColumnName(EnumColumns.Branch))
                        End If
                    End If
                    dr.Close()
                    dr = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: Routes.LoadItem")
                    ' A failed read turns the whole result into Nothing, even if some fields were
                    ' already filled.
                    retObj = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced whatever came back, so a miss stores an empty route with Serial 0
        ' and a failure stores Nothing.
        If UpdateInternalObj Then
            DataObj = retObj
        End If
        Return retObj
    End Function

    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Scode As Integer, ByVal Supervisor As Integer, ByVal Remarks As String, ByVal Status As Integer, ByVal Branch As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim retObj As New SaveResult
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim Other_Con As Boolean = False
        ' Other_Con records that the connection belongs to the caller's transaction; in that case
        ' this method never opens, closes or disposes it.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            Other_Con = True
        End If
        Using cmd As New SqlClient.SqlCommand("AddRoute", Con)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' Parameter names are "@" plus the column name, for example @Serial and @Name, so
                ' they must match the names AddRoute declares.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Supervisor), Supervisor)
                ' Output parameter the procedure fills; it is read only after ExecuteNonQuery has
                ' run.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If Other_Con Then cmd.Transaction = DBTrans
            Try
                If Not Other_Con Then Con.Open()
                cmd.ExecuteNonQuery()
                ' Serial 0 in gives back whatever @newcode holds, for example 57; a nonzero Serial
                ' such as 12 comes back unchanged and @newcode is ignored.
                If Serial = 0 Then
                    Serial = cmd.Parameters("@newcode").Value
                End If
                If Not Other_Con Then Con.Close()
                retObj.Finish(Serial, Result.Success)
            Catch sqlex As SqlException
                LogError(sqlex, " ::Routes.SaveData")
                ' SQL Server error 2601 is a duplicate key row in a unique index; it is reported
                ' as SavedBefore rather than Error_, both with serial 0.
                If sqlex.Number = 2601 Then
                    retObj.Finish(0, Result.SavedBefore)
                Else
                    retObj.Finish(0, Result.Error_)
                End If
            Catch ex As Exception
                LogError(ex, " ::Routes.SaveData")
                retObj.Finish(0, Result.Error_)
            Finally
                ' Runs on success and on failure, and only for a connection this method created.
                If Not Other_Con Then Con.Dispose()
            End Try
        End Using
        Return retObj
    End Function

    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteRoute
        Dim retObj As New EnumDeleteRoute
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim Other_Con As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            Other_Con = True
        End If
        Using cmd As New SqlClient.SqlCommand("DeleteRoute", Con)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                ' NVarChar output of up to 100 characters; only its string form is compared below.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@serial", Serial)
            End With
            Try
                ' With a caller's transaction the command only joins it; otherwise the private
                ' connection is opened here, inside the Try, so an open failure is caught too.
                If Other_Con Then
                    cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                cmd.ExecuteNonQuery()
                If Not Other_Con Then Con.Close()

                ' Output parameter values stay on the command after the connection is closed, so
                ' reading them after Close still works.
                Dim ErrTxt As String = cmd.Parameters("@errtxt").Value.ToString
                If ErrTxt = "1" Then
                    retObj = EnumDeleteRoute.Success
                ElseIf Other_Con Then
                    ' A message-less exception; the original cause, if any, is only passed to
                    ' LogError in the Catch below.
                    Throw New Exception
                End If
            Catch ex As Exception
                LogError(ex, " ::Routes.DeleteItem")
                ' Also catches the exception thrown above, so a failed delete inside a transaction
                ' is logged once and then rethrown as a new exception without the cause.
                If Other_Con Then Throw New Exception
                retObj = EnumDeleteRoute.Error_
            Finally
                If Not Other_Con Then Con.Dispose()
            End Try
        End Using
        Return retObj
    End Function

    ''' <summary>
    ''' Deletes every serial in the list as one unit: either all rows are deleted or none. Without a
    ''' caller's transaction it opens its own connection and transaction, commits at the end and
    ''' rolls back on any failure; with one, it throws and leaves the rollback to the caller. An
    ''' empty list deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim retObj As Boolean = False
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim Other_Con As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            Other_Con = True
        End If
        Try
            If Not Other_Con Then
                Con.Open()
                ' DBTrans is ByRef, so the caller's variable holds this transaction during the
                ' call. It is set back to Nothing once committed or rolled back.
                DBTrans = Con.BeginTransaction
            End If
            ' DeleteItem always gets a transaction here, so it returns Success or throws; either
            ' way a failing serial leaves the loop through the Catch.
            For Each itm In Serials
                If Not DeleteItem(itm, DBTrans) = EnumDeleteRoute.Success Then
                    Throw New Exception
                End If
            Next
            ' Commit and close happen only for the transaction this method began.
            If Not Other_Con Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If
            retObj = True
        Catch ex As Exception
            LogError(ex, " ::Routes.DeleteSomeItems")
            retObj = False
            ' Inside a caller's transaction the failure is rethrown so the caller can roll back
            ' its own work as well.
            If Other_Con Then
                Throw New Exception
            Else
                ' DBTrans can still be Nothing here when Open failed before BeginTransaction ran.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Con.Dispose()
            End If
        End Try
        Return retObj
    End Function

    ''' <summary>
    ''' Deletes all routes matching the filters: GetDataTable selects their Serial values with the
    ''' same transaction, and the list overload deletes them all or none. Filters matching nothing
    ''' give an empty list, and the result is then True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim retObj As Boolean = False
        Dim ListCols As New List(Of EnumColumns)
        ListCols.Add(EnumColumns.Serial)
        Dim intlist As New List(Of Integer)
        Dim Ds As DataSet = GetDataTable(ListCols, Filters, , , , , , DBTrans)
        ' Without a transaction a failed read gives a DataSet with no tables; nothing is deleted.
        If Ds.Tables.Count = 0 Then Return False
        For Each dr As DataRow In Ds.Tables(0).Rows
            ' Each Serial value comes back as an Object and is converted to Integer as it is
            ' added.
            intlist.Add(dr(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(intlist, DBTrans) Then
            retObj = True
        End If
        Return retObj
    End Function

    ''' <summary>
    ''' Builds and runs a select on Routes, always excluding rows whose Serial is 0. Without paging
    ''' the text is "select [top N] columns From [Routes] where Serial&lt;&gt;0 filters [Group by
    ''' ...] [order by ...]" and the DataSet has one table. With an enabled RowNumber range it
    ''' returns two tables: the rows of the page and the total row count. The tables are renamed d0,
    ''' d1 in the DataSet "D". A failure throws inside a caller's transaction and otherwise returns
    ''' a DataSet with no tables.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim sqlTxt As New StringBuilder
        Dim Params As New List(Of SqlParameter)
        ' Paging is used only when a RowNumber range is given and enabled; otherwise RowNumber is
        ' ignored.
        Dim RowfilterMode As Boolean = False
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                RowfilterMode = True
            End If
        End If
        With sqlTxt
            If RowfilterMode Then
                ' In paging mode the query becomes a CTE. Example for rows 11 to 20 of Name and
                ' Serial with no sort: "with tbl as (select Name,Serial,Row_number() over ( order
                ' by serial) as 'RowNumber' From [Routes] where Serial<>0 ...)select * from tbl
                ' where RowNumber between 11 and 20 order by RowNumber;" followed by the same CTE
                ' ending in "select count(*) as RowsCount from tbl".
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In plain mode ResultsCount limits the whole result; in paging mode it is applied
                ' later, to the outer select over the page.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Column names are written without brackets, each followed by a comma; the last comma
            ' is removed in plain mode or followed by the Row_number column in paging mode.
            For Each col As EnumColumns In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If RowfilterMode Then
                .Append("Row_number() over ( order by ")
                Dim IsAdded As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' so the list fits inside the OVER clause. RandomResults only reaches the
                        ' numbering when at least one sort column is given.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsAdded = False
                    End If
                Else
                    IsAdded = False
                End If
                ' With no sort columns the numbering orders by serial, unless a group by leaves
                ' serial out; then the first column, which is grouped, orders it.
                If Not IsAdded Then
                    Dim ColNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i = 0 To ColNames.Length - 1
                        If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsAdded = True
                            Exit For
                        End If
                    Next
                    ' Reached only when a group by leaves out Serial; Cols(0) then orders the
                    ' numbering, so Cols must not be empty. Example: Cols {Branch} and GroupBy
                    ' {Branch} give "order by Branch".
                    If Not IsAdded Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as '" & "RowNumber" & "'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' Every query starts its WHERE clause with this fixed test, so Getfilters output
            ' always begins with a connector; for example a first filter on Name with And_ gives
            ' "where Serial<>0  and Name=" followed by its parameter, with the operator text
            ' coming from GetOperation.
            .Append(" From [" & "Routes" & "] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds the SqlParameters it needs to Params while returning the text, so
            ' text and parameters stay in step.
            .Append(Getfilters(Filters, Params))
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    ' Group by columns are joined with commas and the last comma is removed; the
                    ' selected columns must fit the grouping or SQL Server rejects the query.
                    .Append(" Group by ")
                    For Each g In GroupBy
                        .Append(GetColumnName(g)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not RowfilterMode Then
                ' In plain mode ordering goes at the end, after any group by; in paging mode it
                ' was already used inside Row_number.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else

                ' Closes the CTE. tempTxt keeps everything built so far, from "with tbl as (" up
                ' to ")select ", so the count query below can repeat the same CTE with the same
                ' filters.
                .Append(")select ")
                Dim tempTxt As String
                tempTxt = .ToString

                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The range is inclusive on both ends; FromValue 11 and ToValue 20 give rows
                    ' 11 to 20, ten rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement in the same batch: the saved CTE text followed by "count(*)
                ' as RowsCount from tbl", which counts all matching rows before paging. Both
                ' statements use the same parameters.
                .Append(";").Append(tempTxt).Append(" count(*) as RowsCount from tbl")
                tempTxt = Nothing
            End If
        End With
        Dim retDs As New DataSet("D")
        Dim Con As SqlClient.SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If
        Using cmd As New SqlClient.SqlCommand(sqlTxt.ToString, Con)
            sqlTxt = Nothing
            ' The parameters built by Getfilters are moved onto the command; the query text refers
            ' to them by name.
            If Params.Count > 0 Then
                For Each prm As SqlParameter In Params
                    cmd.Parameters.Add(prm)
                Next
                Params.Clear()
            End If
            Params = Nothing
            ' Inside a caller's transaction the command must join it, or SQL Server refuses to run
            ' it on that connection.
            If Not IsNothing(DBTrans) Then
                cmd.Transaction = DBTrans
            End If
            Using da As New SqlClient.SqlDataAdapter(cmd)
                Try
                    ' Fill opens a closed connection itself and closes it again afterwards, so the
                    ' private connection is never opened explicitly here.
                    da.Fill(retDs)
                    For i = 0 To retDs.Tables.Count - 1
                        ' Renames the tables to d0, d1 in result order; in paging mode d0 holds
                        ' the page and d1 a single row with RowsCount.
                        retDs.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Routes.GetDataTable")
                    ' Inside a caller's transaction the failure is thrown with the full text of
                    ' the original exception as its message; otherwise the DataSet comes back
                    ' empty, with no tables.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return retDs
    End Function

    ''' <summary>
    ''' Writes every pending change in Tablex to Routes in one transaction: Added rows are inserted,
    ''' Modified rows updated by PrimaryColumn, and Deleted rows removed through DeleteItem; other
    ''' rows are skipped. New identity values are written back into each inserted row's Serial
    ''' column. Rows keep their RowState, since AcceptChanges is not called. Commit, rollback and
    ''' the thrown-or-False result follow the same rules as DeleteSomeItems.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Example with Columns {Name, Branch} and PrimaryColumn Serial: "Insert Into Routes
        ' ([Name],[Branch]) values (@Name,@Branch); set @newcode=@@identity" and "Update Routes
        ' set Name=@Name,Branch=@Branch where Serial=@Serial".
        Dim AddCommand As New StringBuilder("Insert Into " & "Routes" & " (")
        Dim retObj As Boolean
        Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
        Dim ParamsTxt As New StringBuilder
        With AddCommand
            For Each col As EnumColumns In Columns
                .Append("[").Append(GetColumnName(col)).Append("]").Append(",")
                ' The comma goes before each parameter except the first, so the list needs no
                ' trimming.
                If ParamsTxt.Length <> 0 Then ParamsTxt.Append(",")
                ParamsTxt.Append("@").Append(GetColumnName(col))
                UpdateCommand.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
            Next
            ' Drops the trailing comma after the last bracketed column name.
            .Remove(.Length - 1, 1)
            .Append(") values (").Append(ParamsTxt.ToString).Append("); set @newcode=@@identity")
            ParamsTxt = Nothing
        End With
        With UpdateCommand
            ' Drops the trailing comma after the last "column=@column" pair before the where
            ' clause is added.
            .Remove(.Length - 1, 1)
            .Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        End With
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim Other_Con As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            Other_Con = True
        End If
        Using cmd As New SqlClient.SqlCommand("", Con)
            Try
                If Not Other_Con Then
                    Con.Open()
                    DBTrans = Con.BeginTransaction
                End If
                ' By this point there is always a transaction, either the caller's or the one just
                ' begun, so every statement below runs in it.
                cmd.Transaction = DBTrans
                For Each rw As DataRow In Tablex.Rows
                    Select Case rw.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If rw.RowState = DataRowState.Added Then
                                cmd.CommandText = AddCommand.ToString
                            Else
                                cmd.CommandText = UpdateCommand.ToString
                            End If
                            With cmd.Parameters
                                ' The one command is reused for every row, so its parameters are
                                ' cleared before each row's values are added.
                                .Clear()
                                For Each col As EnumColumns In Columns
                                    ' Values come from the row's current version; every column in
                                    ' Columns must exist in Tablex under the name GetColumnName
                                    ' gives.
                                    .AddWithValue("@" & GetColumnName(col), rw(GetColumnName(col)))
                                Next
                                If rw.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), rw(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            If rw.RowState = DataRowState.Added Then
                                ' After the insert, @@identity from the same batch lands in
                                ' @newcode and is copied into the row's Serial column, so Tablex
                                ' must have that column even if Serial is not in Columns.
                                rw(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row has no current values, so its Serial is read from the
                            ' Original version, whatever PrimaryColumn is, since DeleteItem deletes
                            ' by Serial. It throws here on failure, which rolls back every row.
                            DeleteItem(rw(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                ' Only a transaction begun here is committed; a caller's transaction stays open
                ' for the caller to commit.
                If Not Other_Con Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                retObj = True
            Catch ex As Exception
                LogError(ex, " ::Routes.UpdateDataTable")
                retObj = False
                ' Inside a caller's transaction the failure is rethrown and the caller must roll
                ' back; otherwise the private transaction, if it was begun, is rolled back here.
                If Other_Con Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Con.Dispose()
                End If
            End Try
        End Using
        Return retObj
    End Function

    ''' <summary>
    ''' Runs GetDataTable with no transaction and no random order, then turns each row of the first
    ''' table into a RouteInfo. Only the columns in Cols are copied; the others keep their defaults.
    ''' With paging, only the page rows are returned, not the count. Any failure, including a query
    ''' that returned no tables, makes the result Nothing.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of RouteInfo)
        Dim retObj As New List(Of RouteInfo)
        Dim tempDataObj As RouteInfo
        Try
            ' A failed query returns a DataSet with no tables, so Tables(0) throws here and the
            ' Catch turns the result into Nothing.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                tempDataObj = New RouteInfo
                For Each col In Cols
                    Select Case col
                        Case EnumColumns.Name
                            ' Each requested column is checked for DBNull before it is assigned,
                            ' so NULLs leave the field default.
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Name = dr(GetColumnName(col))
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Serial = dr(GetColumnName(col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Scode = dr(GetColumnName(col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Servernow = dr(GetColumnName(col))
                        Case EnumColumns.Supervisor
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Supervisor = dr(GetColumnName(col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Remarks = dr(GetColumnName(col))
                        Case EnumColumns.Status
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Status = dr(GetColumnName(col))
                        Case EnumColumns.Branch
                            If Not IsDBNull(dr(GetColumnName(col))) Then tempDataObj.Branch = dr(GetColumnName(col))
                    End Select
                Next
                retObj.Add(tempDataObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Routes.GetListDataObj")
            retObj = Nothing
        End Try
        Return retObj
    End Function

    ''' <summary>
    ''' Builds a RouteInfo from the given values only; it touches neither the database nor the
    ''' cache.
    ''' </summary>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal Scode As Integer, ByVal Servernow As Date, ByVal Supervisor As Integer, ByVal Remarks As String, ByVal Status As Integer, ByVal Branch As Integer) As RouteInfo
        Dim retObj As New RouteInfo
        With retObj
            .Name = Name
            .Serial = Serial
            .Scode = Scode
            .Servernow = Servernow
            .Supervisor = Supervisor
            .Remarks = Remarks
            .Status = Status
            .Branch = Branch

        End With
        Return retObj
    End Function

    ''' <summary>
    ''' This is the default property, so routes(serial) reads or writes the route name. The getter
    ''' loads Serial when the cache holds no route or another one; that load also fills the cache.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' A cache hit needs a cached route with the same Serial; anything else reloads from
            ' the database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                ' The fresh result goes through CheckLoaded before its Name is read.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(value As String)
            ' With UpdateDB False the database is left alone and only the cache below can change.
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Name)
                ' The serial is written into the text as an integer literal and the new value is
                ' passed as a parameter; for serial 12 the text is "Update Routes set [Name]=@Name
                ' where Serial=12".
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction a failure throws before the cache is
                        ' touched. On a private connection the failure is logged and then thrown,
                        ' so the cache below is not touched either. Both carry the cause.
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Name")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
                    End Try
                End Using
            End If
            ' The cache changes only when it already holds this Serial; a setter never loads a
            ' route into it.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = value
                End If
            End If
        End Set
    End Property
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Scode)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        ' As in Name: with a caller's transaction the failure is rethrown;
                        ' otherwise it is logged and thrown, and in both cases the cache keeps its
                        ' old value.
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Scode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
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
    ''' Same flow as the default Name property, for the Date column Servernow. SaveData never passes
    ''' this column, so this setter, or UpdateDataTable with Servernow in its Columns, is what
    ''' writes it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(value As Date)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Servernow)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    ' The Date goes in as a parameter, so no date format is written into the SQL
                    ' text.
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Servernow")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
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
    Public Property Supervisor(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supervisor
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Supervisor
            End If
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Supervisor)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Supervisor")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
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
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(value As String)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Remarks)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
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
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Status)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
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
    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Branch
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Branch
            End If
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim UpdateCommand As New StringBuilder("Update " & "Routes" & " set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                ColName = GetColumnName(EnumColumns.Branch)
                UpdateCommand.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Other_Con As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    Other_Con = True
                End If
                Using cmd As New SqlClient.SqlCommand(UpdateCommand.ToString, Con)
                    UpdateCommand = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If Other_Con Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not Other_Con Then Con.Close()
                    Catch ex As Exception
                        If Other_Con Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Routes.Branch")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not Other_Con Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Branch = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' The single mapping from EnumColumns to column names, used for SQL text, reader and DataRow
    ''' lookups and parameter names alike. NoColumnName gives "", and a value outside the listed
    ''' members falls back to its own enum text, for example a number.
    ''' </summary>
    Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Supervisor
                Return "Supervisor"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' Builds an ORDER BY clause with a leading space, or "" when there are no sort columns and no
    ''' random order. Example: Name descending, then Serial, with RandomResults gives " order by
    ''' [Name] desc,[Serial],newid()"; random order alone gives " order by newid() ".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim retObj As New StringBuilder
        Dim sortCol As SortColumn
        With retObj
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each sortCol In SortCols
                        .Append("[").Append(GetColumnName(sortCol.Column)).Append("]").Append(IIf(sortCol.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Removes the comma left after the last column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' A non-empty result means the sort list was written, so newid() is added as a
                ' final sort key; otherwise it becomes the only key.
                If retObj.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return retObj.ToString
    End Function

    ''' <summary>
    ''' Turns the filters, in list order, into text that GetDataTable appends after "where
    ''' Serial&lt;&gt;0 ", and adds any needed parameters to PList. Each condition is written as
    ''' connector, optional "(", column, operator text from GetOperation, value, optional ")".
    ''' Contains is written as the operation followed by "(column, value)". No filters give "".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim retStr As New StringBuilder
        If Not IsNothing(Filters) Then
            With retStr
                Dim IsAdded As Boolean = True
                For Each flt As Criteria In Filters
                    IsAdded = True
                    ' A RangeValues filter whose range is disabled is skipped entirely, together
                    ' with its connector and bracket, so a bracket placed on such a filter
                    ' disappears with it.
                    If flt.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(flt.KeyValue) Then
                            IsAdded = CType(flt.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If IsAdded Then
                        Select Case flt.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector.
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case flt.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                            Case Else
                        End Select
                        Select Case flt.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(flt.Operation)).Append("(")
                            Case Else
                        End Select
                        ' NoColumnName leaves the column out, so the condition starts straight
                        ' with the operator or value.
                        If flt.ColName <> EnumColumns.NoColumnName Then
                            .Append(GetColumnName(flt.ColName))
                        End If
                        Select Case flt.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator text between the column and the
                            ' value.
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(flt.Operation))
                        End Select
                        Select Case flt.DataType
                            Case EnumDataType.Txt
                                ' The parameter name adds the number of parameters already in
                                ' PList, so repeated columns get different names. Example: a
                                ' RangeValues filter first adds @flt0 and @flt1, then a Txt filter
                                ' on Name becomes @Name2.
                                Dim TxtParamName As String = "@" & GetColumnName(flt.ColName) & PList.Count
                                Select Case flt.Operation
                                    Case EnumOperation.Contains
                                        ' Each Txt filter's parameter is named after its column
                                        ' and its place in the list, for example @Name0. The
                                        ' Contains text is first turned into a full-text search
                                        ' string by GetSearchQuery.
                                        PList.Add(New SqlParameter(TxtParamName, GetSearchQuery(flt.KeyValue.ToString, flt.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(TxtParamName, flt.KeyValue.ToString))
                                End Select
                                .Append(TxtParamName)
                            Case EnumDataType.ListOfInteger
                                ' The list is written into the text as returned by
                                ' GetSerialsStrFromList; no parameter is used.
                                .Append(GetSerialsStrFromList(flt.KeyValue))
                            Case EnumDataType.Int
                                ' The value is written as an integer literal; a KeyValue that CInt
                                ' cannot convert throws here and the query is never built.
                                .Append(CInt(flt.KeyValue))
                            Case EnumDataType.RangeValues
                                If IsAdded Then
                                    With CType(flt.KeyValue, RangeInfo)
                                        ' Both ends become @flt parameters joined by " And "; with
                                        ' an empty PList this writes "@flt0 And @flt1".
                                        retStr.Append(AddFilterParam(PList, .FromValue)).Append(" And ").Append(AddFilterParam(PList, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' A Nothing value writes no value text; any other value becomes an
                                ' @flt parameter.
                                If Not IsNothing(flt.KeyValue) Then
                                    .Append(AddFilterParam(PList, flt.KeyValue))
                                End If
                        End Select
                        Select Case flt.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                            Case Else
                        End Select
                        ' The closing bracket goes after the whole condition, including the
                        ' Contains ")".
                        Select Case flt.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                            Case Else
                        End Select
                    End If
                Next
            End With
        End If
        Return retStr.ToString
    End Function

    Private Function AddFilterParam(ByRef PList As List(Of SqlParameter), ByVal Value As Object) As String
        Dim ParamName As String = "@flt" & PList.Count
        Dim prm As New SqlParameter()
        prm.ParameterName = ParamName
        prm.Value = If(IsNothing(Value), DBNull.Value, Value)
        PList.Add(prm)
        Return ParamName
    End Function

    ''' <summary>
    ''' Words are split on spaces, empty ones dropped, and joined with " And " or " Or ", as
    ''' ContainsType says. A word with an odd number of double quotes opens or closes a phrase, and
    ''' words inside a phrase are joined with " near ". Example with And_: red "big car" becomes
    ''' red And "big near car".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim retStr As New StringBuilder
        ' Runs of spaces produce no empty words, so an empty or all-space string returns "".
        Dim splitList() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        With retStr
            Dim IsNear As Boolean = False
            While i < splitList.Length
                If i <> 0 Then
                    If IsNear Then
                        ' A word that is only a double quote gets no " near " before or after it.
                        ' Example: " big car " splits into a quote, big, car and a quote, and
                        ' becomes "big near car" with no spaces inside the quotes.
                        If splitList(i - 1) <> """" And splitList(i) <> """" Then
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
                ' The quote count is the length lost by removing quotes. It is checked after the
                ' joiner is chosen, so a word opening a phrase is joined with And or Or, and a
                ' word closing one is joined with " near ".
                If (splitList(i).Length - splitList(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If IsNear Then
                        IsNear = False
                    Else
                        IsNear = True
                    End If
                End If
                retStr.Append(splitList(i))
                i += 1
            End While
        End With
        Return retStr.ToString
    End Function

#Region "From Library"


    ''' <summary>
    ''' Removes the listed words, single letters and single digits, ignoring case, by replacing each
    ''' with a space, then collapses whitespace and trims. Example: "The big car" becomes " big car"
    ''' after the first pass and "big car" after Trim. Digits inside longer tokens such as 10 stay,
    ''' because \b must follow the match.
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        'The \b in each "word" below refers to a word boundary. The \s?
        'at the start and end eats up starting and trailing spaces,
        'a single space being inserted later. Between each bar (|) there
        'can be as many noise words as wanted.
        'Every ? means that the preceding character is optional.

        Const strBadWords As String = "\s?\b(?:" _
        & "about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|" _
        & "be|$|because|been|before|being|between|both|but|by|" _
        & "came|can|come|could|" _
        & "did|do|does|" _
        & "each|else|for|from|get|got|has|had|" _
        & "he|have|her|here|him|himself|his|how|" _
        & "if|in|into|is|it|its|" _
        & "just|like|make|many|me|might|more|most|much|must|my|" _
        & "never|no|now|of|on|only|or|other|our|out|over|" _
        & "re|said|same|see|should|since|so|some|still|such|" _
        & "take|than|that|the|their|them|then|there|these|" _
        & "they|this|those|through|to|too|" _
        & "under|up|use|very|want|was|way|we|well|were|what|when|" _
        & "where|which|while|who|will|with|would|you|your|" _
        & "a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z" _
        & ")\b\s?"
        Dim strOut As String = _
            System.Text.RegularExpressions.Regex.Replace(s, strBadWords, " ", _
            System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' The replacements can leave several spaces in a row; this turns every whitespace run into
        ' one space.
        strOut = System.Text.RegularExpressions.Regex.Replace(strOut, "\s+", " ")
        Return strOut.Trim
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the cached route is released; no connection or transaction is held between calls,
        ' so there is nothing else to close.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        ' Set after the first call, so later calls to Dispose do nothing.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object, since Dispose has already done
        ' the cleanup.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class
