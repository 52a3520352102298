' Reads and writes rows of the ResKitchenDisplayUnits SQL Server table through ADO.NET. It covers
' single-row loads keyed by Serial, an insert-or-update through a stored procedure, single and
' batch deletes, filtered, sorted and paged queries, batch writes from a DataTable, and one
' read/write property per column. Query text is built from EnumColumns through GetColumnName, and
' GetDataTable turns Criteria and SortColumn lists into WHERE and ORDER BY text with Getfilters
' and GetSortQuery. Every writing method accepts an optional SqlTransaction: without one it opens
' and closes its own connection, and with one it borrows that transaction's open connection and
' leaves it alone. One cached record, DataObj, is filled by LoadItem, read by the property
' getters, patched by the setters and cleared by Dispose.
Option Strict On
Imports System.Text
Imports System.Data.SqlClient

'''<summary>
'''Auto-generated DAO Class for ResKitchenDisplayUnits Table
'''</summary>
Public Class ResKitchenDisplayUnits_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Both values go straight to the base class constructor and nothing else is prepared, so
    ''' DataObj starts as Nothing and the first property getter always queries the database.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' This is one cached record per DAO instance, filled by LoadItem and updated by the property
    ''' setters when it holds their Serial.
    ''' A property getter returns it only when it holds the Serial asked for.
    ''' </summary>
    Dim DataObj As ResKitchenDisplayUnitInfo = Nothing

    ''' <summary>
    ''' Plain holder for one row. The string fields start as empty strings, so a NULL column or a
    ''' field that was never read comes back as "" rather than Nothing, while the numeric fields
    ''' stay 0 and Servernow stays Date.MinValue.
    ''' </summary>
    Public Class ResKitchenDisplayUnitInfo
        Public Serial As Integer
        Public Name As String = ""
        Public Status As Integer
        Public Branch As Integer
        Public Pincode As String = ""
        Public Servernow As Date
        Public Scode As Integer
        Public DisplayType As Integer
        Public StartTimex As Integer
    End Class

    ''' <summary>
    ''' One WHERE clause for Getfilters. ColName picks the column, DataType picks how KeyValue is
    ''' written (inline integer, parameter, integer list or a RangeInfo pair), Operation supplies
    ''' the comparison text, ConditionType the connector written before the clause, and Position an
    ''' opening or closing bracket. ContainsType matters only for Contains on text, where it joins
    ''' the search words.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Fields set to Nothing take their enum's zero member, and ContainsType has no
        ''' initializer, so it gets the same zero default.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every field at its default. The fields are public, so a caller using this
        ''' constructor sets them directly before passing the filter on.
        ''' </summary>
        Public Sub New()
        End Sub

        ''' <summary>
        ''' The optional arguments default to an And connector with no brackets, so a list built
        ''' only with this constructor chains its clauses with " and " after the fixed
        ''' Serial&lt;&gt;0 condition in GetDataTable.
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
    ''' One ORDER BY entry for GetSortQuery, which writes the column name in square brackets and
    ''' appends " desc" when IsDesc is set.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        ''' <summary>
        ''' IsDescending defaults to False, and for that case GetSortQuery writes nothing after the
        ''' column, so the server's ascending default applies.
        ''' </summary>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Loads item info into internal data object 
    ''' </summary>
    ''' <param name="Serial">Serial to load</param>
    ''' <returns>ResKitchenDisplayUnit Info object if item is found, otherwise Returns Nothing</returns>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ResKitchenDisplayUnitInfo

        ' RetObj starts as an empty record. When no row matches, it is returned with Serial 0 and
        ' default fields rather than Nothing. Nothing comes back only when opening, querying or
        ' reading throws.
        Dim RetObj As New ResKitchenDisplayUnitInfo

        Using Conx As New SqlConnection(ConStr)

            Using Cmd As New SqlCommand("select * from [ResKitchenDisplayUnits] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conx)

                Cmd.Parameters.AddWithValue("@Serial", Serial)

                Try
                    ' The connection is opened inside the Try, so a failure to connect is logged
                    ' and turns the result into Nothing, the same as a failed query.
                    Conx.Open()

                    Dim Dr As SqlDataReader
                    Dr = Cmd.ExecuteReader

                    ' Only the first row is read. Serial is copied from the argument, not from the
                    ' row. Each other column is assigned only when it is not NULL, so a NULL
                    ' leaves the record's default in place.
                    If Dr.Read Then
                        RetObj.Serial = Serial

                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Name))) Then RetObj.Name = CType(Dr(GetColumnName(EnumColumns.Name)), String)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Status))) Then RetObj.Status = CType(Dr(GetColumnName(EnumColumns.Status)), Integer)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Branch))) Then RetObj.Branch = CType(Dr(GetColumnName(EnumColumns.Branch)), Integer)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Pincode))) Then RetObj.Pincode = CType(Dr(GetColumnName(EnumColumns.Pincode)), String)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Servernow))) Then RetObj.Servernow = CType(Dr(GetColumnName(EnumColumns.Servernow)), Date)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.Scode))) Then RetObj.Scode = CType(Dr(GetColumnName(EnumColumns.Scode)), Integer)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.DisplayType))) Then RetObj.DisplayType = CType(Dr(GetColumnName(EnumColumns.DisplayType)), Integer)
                        If Not IsDBNull(Dr(GetColumnName(EnumColumns.StartTimex))) Then RetObj.StartTimex = CType(Dr(GetColumnName(EnumColumns.StartTimex)), Integer)

                    End If
                    Dr.Close()
                    Dr = Nothing

                    Conx.Close()

                Catch ex As Exception
                    LogError(ex, " :: ResKitchenDisplayUnits.LoadItem")
                    RetObj = Nothing
                End Try

            End Using

        End Using

        ' The cache is replaced even by an empty or Nothing result. Example: LoadItem(42) with no
        ' such row leaves DataObj holding Serial 0, so a later Name(42) misses the cache and
        ' queries again, while an earlier cached record for another serial is gone.
        If UpdateInternalObj Then
            DataObj = RetObj
        End If

        Return RetObj
    End Function


    Enum EnumDisplayType
        DisplayScreen = 0
    End Enum
    ''' <summary>
    ''' Saves new or previously saved record
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Pincode As String, ByVal Scode As Integer, ByVal DisplayType As Integer, ByVal StartTimex As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult

        ' The insert-or-update decision lives in the AddResKitchenDisplayUnit stored procedure.
        ' This method binds the values, runs it and reads back @newcode. Servernow is not among
        ' the parameters.
        Dim RetObj As New SaveResult, Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

        ' Without a caller's transaction a private connection is created here and disposed in the
        ' Finally. With one, the transaction's connection is used as it is, without being opened,
        ' closed or disposed here, so it must already be open.
        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsGlobalTrans = True
        End If

        ' Each parameter is named "@" plus the GetColumnName result, so renaming a column there
        ' also renames the parameter the stored procedure has to declare.
        Using Cmd As New SqlCommand("AddResKitchenDisplayUnit", Conx)

            Cmd.CommandType = CommandType.StoredProcedure

            With Cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Pincode), Pincode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.DisplayType), DisplayType)
                .AddWithValue("@" & GetColumnName(EnumColumns.StartTimex), StartTimex)

                ' @newcode is output only, and its value is read after execution only when the
                ' incoming Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

            End With

            If IsGlobalTrans Then Cmd.Transaction = DBTrans

            Try
                If Not IsGlobalTrans Then Conx.Open()
                Cmd.ExecuteNonQuery()

                ' A Serial of 0 marks a new record, and the key the procedure wrote to @newcode
                ' becomes the result. For an existing record, for example Serial 17, @newcode is
                ' ignored and 17 is reported back.
                If Serial = 0 Then ' New 
                    Serial = CType(Cmd.Parameters("@newcode").Value, Integer)
                End If

                If Not IsGlobalTrans Then Conx.Close()

                ' On success the SaveResult carries the final serial. Every failure path below
                ' reports 0 instead.
                RetObj.Finish(Serial, Result.Success, "")

            Catch sqlex As SqlException

                LogError(sqlex, " ::ResKitchenDisplayUnits.SaveData")

                ' SQL Server error 2601 is a duplicate key in a unique index. It is reported as
                ' SavedBefore rather than a general error, and both cases are logged first.
                If sqlex.Number = 2601 Then 'Duplicate
                    RetObj.Finish(0, Result.SavedBefore, "")
                Else
                    RetObj.Finish(0, Result.Error_, "")
                End If

            Catch ex As Exception
                LogError(ex, " ::ResKitchenDisplayUnits.SaveData")
                RetObj.Finish(0, Result.Error_, "")
            Finally
                ' Under a caller's transaction a failure is not rethrown here, so that caller must
                ' check the returned result itself to decide whether to roll back.
                If Not IsGlobalTrans Then Conx.Dispose()
            End Try

        End Using

        Return RetObj
    End Function


    Enum EnumDeleteResKitchenDisplayUnit
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' Delete a saved item by key
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteResKitchenDisplayUnit

        ' RetVal starts at the Error_ member (0). Every path that does not throw sets it
        ' explicitly.
        Dim RetVal As EnumDeleteResKitchenDisplayUnit = Nothing, Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsGlobalTrans = True
        End If

        ' The affected-row count is not checked, so deleting a Serial that has no row still
        ' reports Success.
        Using Cmd As New SqlCommand("DELETE FROM ResKitchenDisplayUnits WHERE Serial=@Serial", Conx)

            Cmd.CommandType = System.Data.CommandType.Text

            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)

            End With

            Try
                If IsGlobalTrans Then
                    Cmd.Transaction = DBTrans
                Else
                    Conx.Open()
                End If

                Cmd.ExecuteNonQuery()

                If Not IsGlobalTrans Then Conx.Close()

                RetVal = EnumDeleteResKitchenDisplayUnit.Success

            Catch ex As Exception
                LogError(ex, " ::ResKitchenDisplayUnits.DeleteItem")
                ' Under a caller's transaction the failure is logged and then rethrown as a bare
                ' Exception, so callers such as DeleteSomeItems see an exception rather than
                ' Error_, and the original details reach only the log.
                If IsGlobalTrans Then
                    Throw New Exception
                Else
                    RetVal = EnumDeleteResKitchenDisplayUnit.Error_
                End If

            Finally
                If Not IsGlobalTrans Then
                    Conx.Dispose()
                End If
            End Try

        End Using

        Return RetVal

    End Function

    ' Purpose: Delete list of serials 

    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Deletes every serial in the list as one unit of work, delegating each row to DeleteItem
        ' on a shared transaction.
        Dim RetSucc As Boolean = False, Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsGlobalTrans = True
        End If

        Try

            If Not IsGlobalTrans Then
                Conx.Open()
                ' With no caller transaction, one connection and one transaction are opened here
                ' and passed to each DeleteItem, so all deletes commit or roll back together.
                ' DBTrans is ByRef, and it is set back to Nothing once this transaction is
                ' committed or rolled back.
                DBTrans = Conx.BeginTransaction
            End If

            Dim CurrSerial As Integer

            ' An empty list commits an empty transaction and returns True. Under any transaction
            ' DeleteItem throws on failure, so the first failing serial jumps straight to the
            ' Catch and the remaining serials are not attempted.
            For Each CurrSerial In Serials

                If DeleteItem(CurrSerial, DBTrans) <> EnumDeleteResKitchenDisplayUnit.Success Then
                    Throw New Exception
                End If

            Next

            If Not IsGlobalTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                Conx.Close()
            End If

            RetSucc = True
        Catch ex As Exception
            LogError(ex, " ::ResKitchenDisplayUnits.DeleteSomeItems")
            RetSucc = False
            ' Under the caller's transaction a bare Exception is rethrown and rolling back is left
            ' to that caller. If Open itself failed, DBTrans is still Nothing here, so only the
            ' connection is disposed. On success the connection is closed instead.
            If IsGlobalTrans Then
                Throw New Exception
            Else
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Conx.Dispose()
            End If

        End Try

        Return RetSucc
    End Function

    ' Purpose: Delete list of items by criteria 
    '
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Deletes in two steps: GetDataTable selects the Serial of every row matching Filters, and
        ' the list overload then deletes those serials, both on DBTrans when one is given.
        Dim RetSucc As Boolean = False
        Dim Columns As New List(Of EnumColumns)
        Columns.Add(EnumColumns.Serial)

        Dim SerialList As New List(Of Integer)
        Dim RowData As DataRow

        ' GetDataTable always adds Serial<>0, so rows with Serial 0 are never selected for
        ' deletion here. Without a transaction a failed select is only logged, and if no table was
        ' filled the count check returns False. Under a transaction the select throws instead.
        Dim Ds As DataSet = GetDataTable(Columns, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each RowData In Ds.Tables(0).Rows
            SerialList.Add(CType(RowData(GetColumnName(EnumColumns.Serial)), Integer))
        Next


        ' An empty match list still goes through the list overload, which commits nothing and
        ' returns True.
        If DeleteSomeItems(SerialList, DBTrans) Then
            RetSucc = True
        End If

        Return RetSucc

    End Function


    ''' <summary>
    ''' Returns a datatable
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                                                                     Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, _
                                                                                                    Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        ' Builds one SQL string and fills a DataSet whose tables are renamed d0, d1 and so on.
        ' Unpaged, the shape is select [top N] columns From the table where Serial<>0, then
        ' filters, an optional group by and an optional order by. Paged, the select is wrapped in
        ' a CTE named tbl with a RowNumber column, and a second statement counts its rows, so d0
        ' holds the page and d1 holds RowsCount.
        Dim SqlTxt As New StringBuilder, PList As New List(Of SqlParameter), RetTable As New DataSet("D")

        Dim IsPaged As Boolean = False
        ' Paging is on only when RowNumber is given and its Enable flag is set. A RangeInfo with
        ' Enable False behaves exactly like passing none.
        If Not IsNothing(RowNumber) Then If RowNumber.Enable Then IsPaged = True

        With SqlTxt
            If IsPaged Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Unpaged, ResultsCount caps the rows with TOP here. Paged, the same cap is
                ' applied to the outer select over the page instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            Dim Col As EnumColumns
            ' Each column is written with a trailing comma. Paged, that comma separates the last
            ' column from the Row_number() column. Unpaged, it is removed in the Else branch
            ' below.
            For Each Col In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If IsPaged Then
                .Append("Row_number() over ( order by ")
                Dim IsOrderByCreated As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text beginning with " order by ", and that prefix
                        ' is cut off because the over clause already wrote order by. Example: a
                        ' descending Name sort puts [Name] desc inside over(), and RandomResults
                        ' adds ,newid() after it.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsOrderByCreated = False
                    End If
                Else
                    IsOrderByCreated = False
                End If
                If Not IsOrderByCreated Then
                    ' EnumColumns has a Serial member, so with no sort columns the row numbers
                    ' follow serial. Cols(0) is used only when a group by leaves serial out.
                    Dim ColsStr As String() = [Enum].GetNames(GetType(EnumColumns)), I As Integer
                    For I = 0 To ColsStr.Length - 1
                        If ColsStr(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsOrderByCreated = True
                            Exit For
                        End If
                    Next
                    If Not IsOrderByCreated Then .Append(GetColumnName(Cols(0)))
                End If
                ' The quoted alias names the column RowNumber, which the outer where and order by
                ' refer to.
                .Append(") as 'RowNumber'")
            Else
                ' Unpaged, this removes the comma left after the last selected column.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is always the first condition, so every clause Getfilters produces must
            ' bring its own connector, " and " or " or ". This condition also means rows with
            ' Serial 0 are never returned.
            .Append(" From [ResKitchenDisplayUnits] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters appends to PList the parameters its text refers to, and they are attached
            ' to the command below.
            .Append(Getfilters(Filters, PList))

            ' The group by list is separate from Cols, so SQL Server rejects the query unless
            ' every selected column is grouped or aggregated.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each Col In GroupBy
                    .Append(GetColumnName(Col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If


            ' Unpaged, ORDER BY goes at the end. Paged, the order already sits inside over(), and
            ' the outer select orders by RowNumber.
            If Not IsPaged Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' The text up to ")select " is saved so it can start a second statement. Appending
                ' count(*) as RowsCount from tbl gives a complete query with its own copy of the
                ' CTE, for example: with tbl as (...)select * from tbl where RowNumber between 11
                ' and 20 order by RowNumber;with tbl as (...)select count(*) as RowsCount from
                ' tbl.
                Dim sqlQuery As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Enable is always True on this branch. Row numbers start at 1 and between is
                ' inclusive, so FromValue 11 and ToValue 20 return the second page of ten. The
                ' bounds are written into the text as integers.
                If RowNumber.Enable Then .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                .Append(" order by RowNumber")
                .Append(";").Append(sqlQuery).Append(" count(*) as RowsCount from tbl")
            End If

        End With

        Dim Conx As SqlConnection = Nothing

        ' A single-line If: with a caller's transaction the command uses that connection and is
        ' enlisted below. Otherwise the new connection is never opened here, and
        ' SqlDataAdapter.Fill opens and closes it around the query.
        If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection

        Using Comm As New SqlCommand(SqlTxt.ToString, Conx)

            With Comm.Parameters
                If PList.Count > 0 Then
                    Dim p As SqlParameter
                    For Each p In PList
                        .Add(p)
                    Next
                    PList.Clear()
                End If
            End With

            If Not IsNothing(DBTrans) Then Comm.Transaction = DBTrans

            Using Adapter As New SqlDataAdapter(Comm)

                Try
                    Adapter.Fill(RetTable)
                    Dim I As Integer
                    For I = 0 To RetTable.Tables.Count - 1
                        ' Tables are renamed in the order they were filled, so paged results
                        ' always put the rows in d0 and the count in d1.
                        RetTable.Tables(I).TableName = "d" & I
                    Next

                Catch ex As Exception
                    LogError(ex, " ::ResKitchenDisplayUnits.GetDataTable")
                    ' Without a caller's transaction a failure is only logged, and the DataSet
                    ' comes back with whatever tables were filled, possibly none. GetListDataObj
                    ' then fails on Tables(0) and returns Nothing. Under a transaction the full
                    ' exception text is rethrown.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try

            End Using
        End Using

        Return RetTable

    End Function

    '' <summary>
    ''' Updates DB from a datatable - Datatable columns names has to be ResKitchenDisplayUnits Columns Names
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Builds one INSERT and one UPDATE template from Columns, then handles each row by
        ' RowState: Added rows are inserted, Modified rows updated by PrimaryColumn, Deleted rows
        ' deleted, and other states skipped. Example with Name and Status, keyed on Serial: Insert
        ' Into ResKitchenDisplayUnits ([Name],[Status]) values (@Name,@Status); set
        ' @newcode=@@identity and Update ResKitchenDisplayUnits set Name=@Name,Status=@Status
        ' where Serial=@Serial.
        Dim AddSqlTxt As New StringBuilder("Insert Into ResKitchenDisplayUnits (")
        Dim UpSqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")

        Dim InsVars As New StringBuilder()

        Dim IsTableUpdated As Boolean
        Dim Col As EnumColumns
        For Each Col In Columns
            AddSqlTxt.Append("[" & GetColumnName(Col) & "]" & ",")
            If InsVars.Length <> 0 Then InsVars.Append(",")
            InsVars.Append("@" & GetColumnName(Col))
            UpSqlTxt.Append(GetColumnName(Col) & "=@" & GetColumnName(Col) & ",")
        Next
        AddSqlTxt.Remove(AddSqlTxt.Length - 1, 1)
        ' @@identity holds the last identity value generated on this connection, and the batch
        ' copies it into the @newcode output parameter.
        AddSqlTxt.Append(") values (").Append(InsVars.ToString).Append("); set @newcode=@@identity")

        InsVars = Nothing

        UpSqlTxt.Remove(UpSqlTxt.Length - 1, 1)
        ' The key column appears in the update only through this where clause, unless it is also
        ' listed in Columns.
        UpSqlTxt.Append(" where " & GetColumnName(PrimaryColumn) & "=@" & GetColumnName(PrimaryColumn))

        Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Conx = New SqlConnection(ConStr)
        Else
            Conx = DBTrans.Connection
            IsGlobalTrans = True
        End If

        Using cmd As New SqlCommand("", Conx)

            Try
                Dim Row As DataRow

                ' Without a caller's transaction one is started here and handed back through the
                ' ByRef DBTrans, so all rows of the table are written or none are.
                If Not IsGlobalTrans Then
                    Conx.Open()
                    DBTrans = Conx.BeginTransaction
                End If

                ' The same command and transaction serve every row. Only CommandText and the
                ' parameters change from row to row.
                cmd.Transaction = DBTrans

                For Each Row In Tablex.Rows
                    Select Case Row.RowState

                        Case DataRowState.Added, DataRowState.Modified

                            If Row.RowState = DataRowState.Added Then
                                cmd.CommandText = AddSqlTxt.ToString
                            Else
                                cmd.CommandText = UpSqlTxt.ToString
                            End If

                            With cmd.Parameters
                                ' Parameters are cleared for each row because the command is
                                ' reused. Values are read from DataTable columns with exactly the
                                ' GetColumnName names, so the table must have those columns.
                                .Clear()
                                For Each Col In Columns
                                    .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            cmd.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' The new identity is written into the row's Serial column
                                ' whatever PrimaryColumn is, so a table with Added rows needs a
                                ' Serial column. Row states are not accepted afterwards, so
                                ' passing the same table again repeats the same writes.
                                Row(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so the key comes from
                            ' its Original version. A failed delete throws, which aborts the whole
                            ' update.
                            cmd.CommandText = "DELETE FROM ResKitchenDisplayUnits WHERE [" & GetColumnName(PrimaryColumn) & "]=@" & GetColumnName(PrimaryColumn)
                            cmd.Parameters.Clear()
                            cmd.Parameters.AddWithValue("@" & GetColumnName(PrimaryColumn), Row.Item(GetColumnName(PrimaryColumn), DataRowVersion.Original))
                            cmd.ExecuteNonQuery()

                    End Select

                Next

                If Not IsGlobalTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Conx.Close()
                End If

                IsTableUpdated = True

            Catch ex As Exception
                LogError(ex, " ::ResKitchenDisplayUnits.UpdateDataTable")
                IsTableUpdated = False
                ' Under a caller's transaction a bare Exception is thrown after logging, and
                ' rolling back is left to that caller. Otherwise the local transaction is rolled
                ' back and False is returned, but Serial values already copied into Added rows
                ' stay in the DataTable.
                If IsGlobalTrans Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Conx.Dispose()
                End If

            End Try

        End Using

        Return IsTableUpdated

    End Function


    ''' <summary>
      ''' Returns a list of objects
      ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                                    Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ResKitchenDisplayUnitInfo)


        ' Runs GetDataTable with random order off and no transaction, then maps each row of the
        ' first table into a ResKitchenDisplayUnitInfo. Only the fields named in Cols are filled,
        ' and the rest keep their defaults. When paged, the RowsCount table is not read.
        Dim ResList As New List(Of ResKitchenDisplayUnitInfo)

        Try

            Dim Row As DataRow
            ' A query that matches nothing gives an empty list. A query that failed leaves no
            ' Tables(0), so it lands in the Catch and returns Nothing instead.
            For Each Row In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim RowObj As New ResKitchenDisplayUnitInfo
                Dim Col As EnumColumns
                ' Each requested column is matched to its field by name. NoColumnName matches no
                ' Case and sets nothing.
                For Each Col In Cols

                    Select Case Col

                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Serial = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Name
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Name = CType(Row(GetColumnName(Col)), String)

                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Status = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Branch
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Branch = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.Pincode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Pincode = CType(Row(GetColumnName(Col)), String)

                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Servernow = CType(Row(GetColumnName(Col)), Date)

                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.Scode = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.DisplayType
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.DisplayType = CType(Row(GetColumnName(Col)), Integer)

                        Case EnumColumns.StartTimex
                            If Not IsDBNull(Row(GetColumnName(Col))) Then RowObj.StartTimex = CType(Row(GetColumnName(Col)), Integer)

                    End Select


                Next
                ResList.Add(RowObj)
            Next

        Catch ex As Exception
            LogError(ex, " :: ResKitchenDisplayUnits.GetListDataObj")
            ResList = Nothing
        End Try

        Return ResList

    End Function


    ''' <summary>
    ''' Returns ResKitchenDisplayUnit object 
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Pincode As String, ByVal Servernow As Date, ByVal Scode As Integer, ByVal DisplayType As Integer, ByVal StartTimex As Integer) As ResKitchenDisplayUnitInfo

        ' Builds a record in memory only, without touching the database or the DataObj cache.
        Dim RetObj As New ResKitchenDisplayUnitInfo

        With RetObj
            .Serial = Serial
            .Name = Name
            .Status = Status
            .Branch = Branch
            .Pincode = Pincode
            .Servernow = Servernow
            .Scode = Scode
            .DisplayType = DisplayType
            .StartTimex = StartTimex
        End With

        Return RetObj

    End Function


    ''' <summary>
    ''' Get or Set Name field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' Name is the Default property, so indexing the DAO with a serial reads it. A cached
            ' DataObj is returned only when it holds this Serial. Otherwise LoadItem runs, and it
            ' then caches its own result.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Name
        End Get
        Set(ByVal value As String)

            ' With UpdateDB True, a one-column UPDATE runs for this Serial. The serial is written
            ' into the SQL text, and the new value goes in as a parameter. Example: Name(7) =
            ' "Grill" runs Update ResKitchenDisplayUnits set [Name]=@Name where Serial=7. An
            ' unknown Serial updates nothing and raises no error.
            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Name)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                ' A single-line If, so both statements after Else, including IsGlobalTrans = True,
                ' run only when a transaction was passed in.
                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        ' A borrowed connection is used as it is and must already be open. Only
                        ' the private connection is opened, closed and disposed here.
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        ' Under a caller's transaction a failure throws an exception that carries
                        ' the original. Otherwise the failure is logged and rethrown, so the cache
                        ' below is not updated.
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Name")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
                    End Try
                End Using

            End If

            If UpdateInternalObj Then
                ' With no cached record for this Serial, the cache is left as it is and the next
                ' getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get or Set Status field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Returns 0 both for a stored 0 and for a missing row or a failed load, because a
            ' Nothing from LoadItem is replaced by a blank record.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Status
        End Get
        Set(ByVal value As Integer)

            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Status")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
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
    ''' Get or Set Branch field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' A cache miss calls LoadItem with caching on, so reading one field of another serial
            ' replaces the whole cached record, and a following getter for that same serial needs
            ' no query.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Branch
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Branch
        End Get
        Set(ByVal value As Integer)

            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Branch)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Branch")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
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
    ''' Get or Set Pincode field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property Pincode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A NULL Pincode, a missing row and a failed load all read as the empty string, since
            ' the blank record and LoadItem both start Pincode at "".
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Pincode
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Pincode
        End Get
        Set(ByVal value As String)

            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Pincode)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Pincode")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
                    End Try
                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Pincode = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get or Set Servernow field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            ' A missing row or a NULL column returns Date.MinValue, the default of a blank record.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Servernow
        End Get
        Set(ByVal value As Date)

            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        ' AddWithValue infers the parameter type from the Date value, so the
                        ' column receives a date and time value, not text.
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Servernow")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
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
    ''' Get or Set Scode field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.Scode
        End Get
        Set(ByVal value As Integer)

            ' With UpdateDB False nothing is written. Only the cache changes, and only when it
            ' already holds this Serial.
            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.Scode")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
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
    ''' Get or Set DisplayType field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property DisplayType(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Works like the other getters. Any integer found in the row is returned, with no
            ' check against EnumDisplayType.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.DisplayType
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.DisplayType
        End Get
        Set(ByVal value As Integer)

            ' Any integer value is written as given. Nothing here limits it to the members of
            ' EnumDisplayType.
            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.DisplayType)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.DisplayType")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
                    End Try
                End Using

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.DisplayType = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Get or Set StartTimex field in ResKitchenDisplayUnits table for one record
    ''' </summary>
    ''' <param name="Serial">Serial</param>
    ''' <remarks></remarks>
    Public Property StartTimex(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' Works like the other getters: a cached record for this Serial is returned without a
            ' query, so a value changed in the database by other code is not seen until a
            ' different serial is loaded or LoadItem runs again.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.StartTimex
            Dim Item As ResKitchenDisplayUnitInfo = LoadItem(Serial)
            If IsNothing(Item) Then Item = New ResKitchenDisplayUnitInfo
            Return Item.StartTimex
        End Get
        Set(ByVal value As Integer)

            If UpdateDB Then
                Dim SqlTxt As New StringBuilder("Update ResKitchenDisplayUnits set ")
                Dim ColName As String = GetColumnName(EnumColumns.StartTimex)
                SqlTxt.Append("[" & ColName & "]=@" & ColName & " where " & GetColumnName(EnumColumns.Serial) & "=" & Serial)

                Dim Conx As SqlConnection = Nothing, IsGlobalTrans As Boolean = False

                If IsNothing(DBTrans) Then Conx = New SqlConnection(ConStr) Else Conx = DBTrans.Connection : IsGlobalTrans = True

                Using Cmd As New SqlCommand(SqlTxt.ToString, Conx)
                    SqlTxt = Nothing
                    With Cmd.Parameters
                        .AddWithValue("@" & ColName, value)
                    End With
                    Try
                        If IsGlobalTrans Then Cmd.Transaction = DBTrans Else Conx.Open()
                        Cmd.ExecuteNonQuery()
                        If Not IsGlobalTrans Then Conx.Close()
                    Catch ex As Exception
                        If IsGlobalTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ResKitchenDisplayUnits.StartTimex")
                            Throw New Exception(ex.ToString)
                        End If
                    Finally
                        If Not IsGlobalTrans Then Conx.Dispose()
                    End Try
                End Using

            End If

            ' With UpdateDB True and UpdateInternalObj False, the database changes but a cached
            ' record for this Serial keeps the old value, and later getters return that old value
            ' without querying.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.StartTimex = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' GetDataTable reads these member names by reflection to find one equal to "serial", and
    ''' GetListDataObj switches on them. NoColumnName lets a Criteria add a clause with no column in
    ''' front of its operation text.
    ''' </summary>
    Enum EnumColumns
        Serial
        Name
        Status
        Branch
        Pincode
        Servernow
        Scode
        DisplayType
        StartTimex
        NoColumnName
    End Enum


#Region "Helping Functions"

    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Pincode
                Return "Pincode"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.DisplayType
                Return "DisplayType"
            Case EnumColumns.StartTimex
                Return "StartTimex"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select

    End Function

     ''' <summary>
     ''' Returns "" when there are no sort columns and RandomResults is False, and otherwise text
     ''' beginning with " order by ". Example: Status descending, then Name, gives " order by
     ''' [Status] desc,[Name]". With RandomResults it gains ",newid()", which shuffles only rows
     ''' that tie on the listed columns. With no sort columns it is " order by newid() " alone.
     ''' </summary>
     Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String

        Dim SortQuery As New StringBuilder

        With SortQuery
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    Dim Col As SortColumn
                    For Each Col In SortCols
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If RandomResults Then
                If SortQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With

        Return SortQuery.ToString

     End Function

     Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Qry As New StringBuilder

        If Not IsNothing(Filters) Then

            With Qry
                Dim ToBeContinued As Boolean = True
                Dim Filter As Criteria
                ' Each filter writes, in order: its connector, an optional "(", and for Contains
                ' the GetOperation text plus "(". Then come the column, ", " or the GetOperation
                ' text, the value, ")" for Contains, and an optional ")". A Txt Contains filter on
                ' Name with value hot dog, as the first parameter, writes " and ", the Contains
                ' text and "(Name, @Name0)", and adds parameter @Name0 = "hot And dog". Brackets
                ' balance only if the caller
                ' sets Position to match.
                For Each Filter In Filters

                    ToBeContinued = True
                    ' For RangeValues, KeyValue must be a RangeInfo, or the DirectCast throws.
                    ' When its Enable flag is False the whole filter writes nothing, including its
                    ' connector and any bracket it carries.
                    If Filter.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Filter.KeyValue) Then
                        ToBeContinued = DirectCast(Filter.KeyValue, RangeInfo).Enable
                    End If

                    If ToBeContinued Then

                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, which is only valid where the text
                            ' before already ends a condition, such as just after an opening
                            ' bracket.
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select

                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName
                                ' do not add column  
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select

                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select

                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Dim PName As String = "@" & GetColumnName(Filter.ColName) & PList.Count
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        PList.Add(New SqlParameter(PName, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(PName, Filter.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' The list's text from GetSerialsStrFromList goes straight into
                                ' the SQL after the operation text, with no parameters added.
                                .Append(GetSerialsStrFromList(CType(Filter.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Int values go into the SQL text itself. Txt, range and other
                                ' values become parameters, each named "@" plus the column name
                                ' and the count of parameters before it.
                                .Append(CType(Filter.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If ToBeContinued Then
                                    Dim tmpVar As RangeInfo = DirectCast(Filter.KeyValue, RangeInfo)
                                    ' The range gets no keyword of its own and is written after
                                    ' whatever GetOperation returned. A range of 5 to 9 on Serial,
                                    ' with no parameters before it, writes "@Serial0 And @Serial1".
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, tmpVar.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, tmpVar.ToValue))
                                    Qry.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    tmpVar = Nothing
                                End If
                            ' No_DATA writes no value, so the clause consists of the column and
                            ' operation text alone.
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type passes KeyValue to a parameter unchanged,
                                ' and the SqlParameter infers the SQL type from the object.
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                                .Append(PList(PList.Count - 1).ParameterName)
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

        Return Qry.ToString

    End Function

     Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String

        Dim RetQry As New StringBuilder

        ' Words are split on spaces, dropping empty ones. Outside quotes they are joined by " And "
        ' or " Or " according to ContainsType. Inside a quoted phrase they are joined by " near ".
        ' For the input "fried rice" noodle, the tokens are "fried, rice" and noodle, and the
        ' result is "fried near rice" And noodle. Empty input gives an empty string.
        Dim strArr As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

        Dim I As Integer = 0
        Dim BeenApostrope As Boolean = False

        With RetQry
            While I < strArr.Length
                If I <> 0 Then
                    If BeenApostrope Then
                        ' Next to a token that is only a quote mark, no " near " is written.
                        ' Example: the words " fried rice " with detached quotes split into ",
                        ' fried, rice and ", which gives "fried near rice".
                        If strArr(I - 1) <> """" And strArr(I) <> """" Then
                            .Append(" near ")
                        End If

                    Else
                        ' With Empty_ no joiner is written outside quotes, so hot dog becomes
                        ' hotdog.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' The state toggles once per token with an odd number of quotes. A single token
                ' with quotes at both ends therefore leaves it as it was.
                If (strArr(I).Length - strArr(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If BeenApostrope Then
                        BeenApostrope = False
                    Else
                        BeenApostrope = True
                    End If
                End If

                RetQry.Append(strArr(I))
                I += 1
            End While
        End With

        Return RetQry.ToString

    End Function

    Public Function StripNoiseWords(ByVal s As String) As String
        ' ADD NOISE WORDS AS NEEDED  (must be lower case with no whitespaces around each word)
        Dim noiseWords As String = "\s?\b(?:" & _
        "about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0" & _
        "|be|$|because|been|before|being|between|both|but|by|came|can|come|could" & _
        "|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him" & _
        "|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more" & _
        "|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re" & _
        "|said|same|see|should|since|so|some|still|such|take|than|that|the|their" & _
        "|them|then|there|these|they|this|those|through|to|too|under|up|use" & _
        "|very|want|was|way|we|well|were|what|when|where|which|while|who" & _
        "|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r" & _
        "|s|t|u|v|w|x|y|z" & _
        ")\b\s?"

        ' Each listed word is matched whole and without regard to case, together with one
        ' whitespace character on either side, and replaced by a space. Runs of whitespace then
        ' collapse to one space and the ends are trimmed. "The hot dog" becomes "hot dog". Single
        ' digits and single letters are removed as well.
        Dim noiseRemoved As String = System.Text.RegularExpressions.Regex.Replace(s, noiseWords, " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        noiseRemoved = Text.RegularExpressions.Regex.Replace(noiseRemoved, "\s+", " ")
        Return noiseRemoved.Trim
    End Function

#End Region

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Dispose only drops the cached record. Connections are locals inside each method, so the
        ' class holds none between calls.
        If Not Me.disposedValue Then
            If disposing Then

            End If
            DataObj = Nothing
        End If
        ' The flag is set on every call, so a second Dispose skips the cleanup. Other methods do
        ' not read it, so a getter after Dispose just loads and caches again.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
