' Reads and writes rows of the ItemsAddOns table in SQL Server through ADO.NET, either one record
' at a time or as filtered, sorted and paged result sets. GetDataTable builds one SQL text from a
' column list, Criteria filters (turned into parameters by Getfilters), SortColumn entries
' (GetSortQuery), grouping and an optional row-number window. DeleteSomeItems by filter and
' GetListDataObj are both built on GetDataTable. Write methods take an optional caller
' transaction: with one they use its connection and leave opening, committing and closing to the
' caller, and without one they own their connection and, for multi-row work, their own
' transaction. The single-field properties read through a one-record cache that LoadItem fills,
' and their setters write one column and keep that cache in step.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' Data access for the ItemsAddOns table. The last record loaded is cached in DataObj, and
''' the indexed properties read that cache.
''' </summary>
Public Class ItemsAddOns_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' One cached record for the whole instance, used only for its own Serial. It is shared by
    ''' Itemcode, Status and Name.
    ''' </summary>
    Private DataObj As ItemsAddOnInfo = Nothing
    ''' <summary>
    ''' Column selector used by every query builder here. GetColumnName turns each value into its
    ''' SQL column name, and NoColumnName maps to an empty string so that a filter can be written
    ''' without a column.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Itemcode
        Status
        Name
        NoColumnName
    End Enum
    ''' <summary>
    ''' The connection string and database name go to the base class. ConStr, which every method
    ''' here uses to create its own connections, is not declared in this class and comes from that
    ''' base.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    ''' <summary>
    ''' Plain holder for one row. A field that was not loaded keeps 0 or an empty Name, so a default
    ''' value cannot be told apart from a missing one.
    ''' </summary>
    Public Class ItemsAddOnInfo
        Public Serial As Integer
        Public Itemcode As Integer
        Public Status As Integer
        Public Name As String = ""
    End Class
    ''' <summary>
    ''' One WHERE condition as read by Getfilters. ConditionType gives the " and " or " or " written
    ''' before it, and Position adds an opening or closing bracket. DataType decides whether
    ''' KeyValue becomes a parameter, inline text or nothing. ContainsType is used only for a Txt
    ''' Contains search, where it joins the words.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub

        ''' <summary>
        ''' The defaults give a condition joined with " and ", with no brackets, whose Contains
        ''' words are joined by And.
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
    ''' One ORDER BY entry. GetSortQuery writes the column in square brackets and adds " desc" when
    ''' IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    ''' <summary>
    ''' Result of DeleteItem. Success means the statement ran, not that a row matched.
    ''' </summary>
    Public Enum EnumDeleteItemsAddOn
        Error_
        Success
    End Enum

#Region " Access Data Base "

    ''' <summary>
    ''' Loads one row by Serial. When no row matches, the result is a new object with Serial 0 and
    ''' default fields rather than Nothing. When the query throws, the error is logged and Nothing
    ''' is returned. Either result replaces the cache when UpdateInternalObj is True, so an empty or
    ''' failed load also clears any cached record.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ItemsAddOnInfo
        Dim _DataObj As New ItemsAddOnInfo()
        Using Conn As New SqlConnection(ConStr)
            Using CMD As New SqlCommand("select * from [ItemsAddOns] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Conn)
                CMD.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Conn.Open()
                    Dim _Read As SqlDataReader = CMD.ExecuteReader()
                    If _Read.Read() Then

                        ' Serial is copied from the argument, not from the row. Each other column
                        ' is set only when it is not DBNull, so a null keeps the object's default.
                        _DataObj.Serial = Serial
                        If Not IsDBNull(_Read(GetColumnName(EnumColumns.Itemcode))) Then _DataObj.Itemcode = CType(_Read(GetColumnName(EnumColumns.Itemcode)), Integer)
                        If Not IsDBNull(_Read(GetColumnName(EnumColumns.Status))) Then _DataObj.Status = CType(_Read(GetColumnName(EnumColumns.Status)), Integer)
                        If Not IsDBNull(_Read(GetColumnName(EnumColumns.Name))) Then _DataObj.Name = CType(_Read(GetColumnName(EnumColumns.Name)), String)

                    End If
                    _Read.Close()
                    _Read = Nothing
                    Conn.Close()
                Catch ex As Exception
                    LogError(ex, " :: ItemsAddOns.LoadItem")
                    _DataObj = Nothing
                End Try
            End Using
        End Using

        If UpdateInternalObj Then DataObj = _DataObj
        Return _DataObj
    End Function
    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial. The returned
    ''' SaveResult carries the new identity for an insert, the given Serial for an update, and 0 on
    ''' any failure. With a caller transaction the command joins it. Without one, a connection is
    ''' opened and disposed for this call only.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Status As Integer, ByVal Name As String, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim ReturnObj As New SaveResult
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
        Dim SqlStr As New StringBuilder()
        If Serial = 0 Then
            ' The batch stores @@identity into the output parameter @newcode, so the new Serial
            ' comes back without a second query.
            SqlStr.Append("Insert Into ItemsAddOns ([").Append(GetColumnName(EnumColumns.Itemcode)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Name)).Append("]) Values (@Itemcode,@Status,@Name) set @newcode=@@identity")
        Else
            SqlStr.Append("UPDATE ItemsAddOns SET [").Append(GetColumnName(EnumColumns.Itemcode)).Append("]= @Itemcode,[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status,[").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name where Serial=@Serial")
        End If
        Using CMD As New SqlCommand(SqlStr.ToString, Conn)
            SqlStr = Nothing
            CMD.CommandType = CommandType.Text
            With CMD.Parameters
                ' All five parameters are added for both statement forms, although the INSERT does
                ' not use @Serial and the UPDATE does not use @newcode. SQL Server accepts
                ' declared parameters that the text leaves unused, so one parameter block serves
                ' both statements.
                .AddWithValue("@" & GetColumnName(ItemsAddOns_DAO.EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(ItemsAddOns_DAO.EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(ItemsAddOns_DAO.EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(ItemsAddOns_DAO.EnumColumns.Name), Name)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If IsInTrans Then CMD.Transaction = DBTrans
            Try
                If Not IsInTrans Then Conn.Open()
                CMD.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Example: an insert that receives identity 57 reports Serial 57, while an
                    ' update of Serial 12 reports 12 unchanged.
                    Serial = CType(CMD.Parameters("@newcode").Value, Integer)
                End If
                If Not IsInTrans Then Conn.Close()
                ReturnObj.Finish(Serial, Result.Success, "")
            Catch ex As System.Data.SqlClient.SqlException
                LogError(ex, " ::ItemsAddOns.SaveData")
                ' SQL Server raises error 2601 for a duplicate key in a unique index, so that case
                ' is reported as SavedBefore instead of a general error. Neither catch rethrows,
                ' even inside a caller transaction.
                If ex.Number = 2601 Then ReturnObj.Finish(0, Result.SavedBefore, "") Else ReturnObj.Finish(0, Result.Error_, "")
            Catch ex As Exception
                LogError(ex, " ::ItemsAddOns.SaveData")
                ReturnObj.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection created here is disposed. A transaction's connection stays
                ' open for the caller.
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return ReturnObj
    End Function
    ''' <summary>
    ''' Deletes one row by Serial. The affected-row count is not checked, so a Serial with no row
    ''' still returns Success. Outside a transaction a failure returns Error_. Inside one it throws,
    ''' which lets callers such as DeleteSomeItems and UpdateDataTable reach their rollback path.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteItemsAddOn
        Dim ReturnValue As EnumDeleteItemsAddOn = Nothing
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
        Using CMD As New SqlCommand("DELETE FROM ItemsAddOns WHERE Serial=@Serial", Conn)
            CMD.CommandType = CommandType.Text
            With CMD.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IsInTrans Then CMD.Transaction = DBTrans Else Conn.Open()
                CMD.ExecuteNonQuery()
                If Not IsInTrans Then Conn.Close()
                ReturnValue = EnumDeleteItemsAddOn.Success
            Catch ex As Exception
                LogError(ex, " ::ItemsAddOns.DeleteItem")
                ' The original exception is logged before a new one is thrown, so its details
                ' survive only in the log.
                If IsInTrans Then Throw New Exception Else ReturnValue = EnumDeleteItemsAddOn.Error_
            Finally
                If Not IsInTrans Then Conn.Dispose()
            End Try
        End Using
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Deletes each listed Serial through DeleteItem inside one transaction. When this method owns
    ''' the transaction, either every row is deleted or none is. An empty list still opens, begins
    ''' and commits, and returns True. With a caller transaction, any failure is thrown on and the
    ''' rollback is left to the caller.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim ReturnValue As Boolean = False
        Dim Conn As SqlConnection = Nothing
        Dim IsInTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsInTrans = True
        Try
            ' Both Conn.Open and BeginTransaction run only when no transaction was passed in.
            ' Because DBTrans is ByRef, a caller variable passed as Nothing holds the transaction
            ' created here during the call; it is set back to Nothing once committed or rolled back.
            If Not IsInTrans Then Conn.Open() : DBTrans = Conn.BeginTransaction
            For Each srl In Serials
                ' DeleteItem receives the transaction, so a failure there already throws. The
                ' comparison with Success also sends any other result to the catch path.
                If Me.DeleteItem(srl, DBTrans) <> EnumDeleteItemsAddOn.Success Then Throw New Exception
            Next
            If Not IsInTrans Then DBTrans.Commit() : DBTrans = Nothing : Conn.Close()
            ReturnValue = True
        Catch ex As Exception
            LogError(ex, " ::ItemsAddOns.DeleteSomeItems")
            ReturnValue = False
            ' This single-line If ends in a Throw when a caller transaction was given. The two
            ' lines after it therefore run only when this method owns the transaction, and a
            ' caller's transaction and connection are left untouched.
            If IsInTrans Then Throw New Exception Else If Not (IsNothing(DBTrans)) Then DBTrans.Rollback()
            DBTrans = Nothing
            Conn.Dispose()
        End Try
        Return ReturnValue
    End Function
    ''' <summary>
    ''' Finds the Serial of every row matching the filters, then deletes those rows through the list
    ''' overload, passing the same transaction to both steps. Filters that match nothing give an
    ''' empty list, and the method returns True. When the select fails outside a transaction,
    ''' GetDataTable returns a DataSet with no tables, and this method returns False before deleting
    ''' anything.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim ReturnValue As Boolean = False
        Dim Columns As New List(Of EnumColumns)
        Columns.Add(EnumColumns.Serial)
        ' Despite its name, this list holds Serial values read from the one selected column.
        Dim Itemcodes As New List(Of Integer)
        Dim Ds As DataSet = Me.GetDataTable(Columns, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each row As DataRow In Ds.Tables(0).Rows
            Itemcodes.Add(CType(row(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        If DeleteSomeItems(Itemcodes, DBTrans) Then ReturnValue = True

        Return ReturnValue
    End Function
    ''' <summary>
    ''' Builds and runs one SELECT over ItemsAddOns. Without an enabled row range it is a plain
    ''' select with optional top, filters, group by and order by, and it returns one table. With
    ''' RowNumber.Enable, the select is wrapped in a common table expression that adds a RowNumber
    ''' column. The rows in the range then come back as table d0 and the CTE's total row count as
    ''' table d1. On failure outside a transaction, the DataSet comes back with no tables.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = Nothing, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim SqlStr As New StringBuilder()
        Dim Params As New List(Of SqlClient.SqlParameter)
        Dim WithRowNumbers As Boolean = False

        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then WithRowNumbers = True

        With SqlStr
            If WithRowNumbers Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' A ResultsCount of 0 adds no TOP. In row-number mode TOP is applied to the outer
                ' select instead of here.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If
            For Each Col As EnumColumns In Cols
                ' Each column gets a trailing comma. In row-number mode that comma separates the
                ' last column from Row_number(); otherwise the Remove in the Else branch below
                ' deletes it.
                .Append(GetColumnName(Col)).Append(",")
            Next
            If WithRowNumbers Then
                .Append("Row_number() over ( order by ")
                Dim gotOrderBy As Boolean = True
                If Not (IsNothing(SortColumns)) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that begins " order by ". That prefix is cut,
                        ' so only the column list goes inside the OVER clause, plus ",newid()"
                        ' when RandomResults is True. Without sort columns, RandomResults has no
                        ' effect in row-number mode.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        gotOrderBy = False
                    End If
                Else
                    gotOrderBy = False
                End If
                If gotOrderBy = False Then
                    ' EnumColumns contains Serial, so this loop finds it and orders the row numbers
                    ' by serial. The Cols(0) fallback below is reached only when a group by leaves
                    ' serial out.
                    Dim sz() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To sz.Length - 1
                        If sz(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            gotOrderBy = True
                            Exit For
                        End If
                    Next
                    ' Example: GroupBy {Itemcode} with Cols {Itemcode} and no sort columns gives
                    ' "over ( order by Itemcode)".
                    If gotOrderBy = False Then .Append(GetColumnName(Cols(0)))
                End If
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' Getfilters writes " and " or " or " before each condition, and the fixed Serial<>0
            ' test gives that connector something to follow. Example: Cols {Serial, Name},
            ' ResultsCount 10 and Name sorted descending give "select  top 10 Serial,Name From
            ' [ItemsAddOns] where Serial<>0  order by [Name] desc".
            .Append(" From [ItemsAddOns] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, Params))
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                ' Drops the comma left after the last GROUP BY column.
                .Remove(.Length - 1, 1)
            End If
            If Not WithRowNumbers Then
                'Add Ordering
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else 'Rownumber here
                ' Str captures the text up to and including ")select ", so the CTE definition is
                ' repeated for the count query appended below. That query ends "select  count(*)
                ' as RowsCount from tbl", counting every CTE row regardless of the range or TOP.
                .Append(")select ")
                Dim Str As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both bounds are inclusive and pass through CInt, so FromValue 21 and ToValue
                    ' 40 return the third page of 20 rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                'Count(*)
                .Append(";").Append(Str).Append(" count(*) as RowsCount from tbl")
                Str = Nothing
            End If
        End With
        Dim _DataSet As New DataSet("D")
        Dim Conn As SqlConnection = Nothing
        ' With a transaction, its connection is used. Otherwise a new connection is created, and
        ' SqlDataAdapter.Fill opens and closes it around the query.
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection
        Using CMD As New SqlCommand(SqlStr.ToString, Conn)
            SqlStr = Nothing
            If Params.Count > 0 Then
                For Each P As SqlParameter In Params
                    CMD.Parameters.Add(P)
                Next
                Params.Clear()
            End If
            Params = Nothing
            If Not IsNothing(DBTrans) Then CMD.Transaction = DBTrans
            Using MyDataAdapter As New SqlDataAdapter(CMD)
                Try
                    ' Fill creates one table per result set, so row-number mode yields two tables,
                    ' renamed d0 and d1 below.
                    MyDataAdapter.Fill(_DataSet)
                    For I As Integer = 0 To _DataSet.Tables.Count - 1
                        _DataSet.Tables(I).TableName = "d" & I
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ItemsAddOns.GetDataTable")
                    ' Inside a transaction the error is rethrown with the full text of the
                    ' original, so the caller can roll back. Outside one, the empty DataSet is the
                    ' only sign of failure.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using

        Return _DataSet
    End Function
    ''' <summary>
    ''' Writes Added and Modified rows as INSERT or UPDATE over the listed Columns, and deletes
    ''' Deleted rows by Serial. Unchanged and Detached rows are skipped. All of it runs in
    ''' one transaction, and RowState is not reset afterwards.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' The INSERT and UPDATE texts are built once from Columns and reused for every row; only
        ' the parameters are rebuilt per row. Example: Columns {Itemcode, Name} with PrimaryColumn
        ' Serial give "Insert Into ItemsAddOns ([Itemcode],[Name]) values (@Itemcode,@Name); set
        ' @newcode=@@identity" and "Update ItemsAddOns set Itemcode=@Itemcode,Name=@Name where
        ' Serial=@Serial".
        Dim SQLInsert As New StringBuilder("Insert Into ItemsAddOns (")
        Dim SqlUpdate As New StringBuilder("Update ItemsAddOns set ")
        Dim Values As New StringBuilder()
        For Each Col As EnumColumns In Columns
            SQLInsert.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If Values.Length <> 0 Then Values.Append(",")
            Values.Append("@").Append(GetColumnName(Col))
            SqlUpdate.Append(GetColumnName(Col)).Append("=").Append("@").Append(GetColumnName(Col)).Append(",")
        Next
        SQLInsert.Remove(SQLInsert.Length - 1, 1)
        SQLInsert.Append(") values (").Append(Values.ToString).Append("); set @newcode=@@identity")
        Values = Nothing
        SqlUpdate.Remove(SqlUpdate.Length - 1, 1)
        SqlUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim Conn As SqlConnection = Nothing
        Dim IsinTrans As Boolean = False
        If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : IsinTrans = True
        Using CMD As New SqlCommand("", Conn)
            Try
                ' When no transaction is passed, one is begun here. Because DBTrans is ByRef, the
                ' caller's variable holds it until the commit or rollback sets it back to Nothing.
                If Not IsinTrans Then Conn.Open() : DBTrans = Conn.BeginTransaction()
                CMD.Transaction = DBTrans
                ' Values are read from each row by column name, so the table needs a column for
                ' every entry in Columns, and a Serial column for added and deleted rows.
                For Each row As DataRow In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then CMD.CommandText = SQLInsert.ToString Else CMD.CommandText = SqlUpdate.ToString
                            With CMD.Parameters
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(Col), row(GetColumnName(Col)))
                                Next
                                ' An added row gets the output parameter for its new identity. A
                                ' modified row gets the primary-key parameter for the WHERE
                                ' clause.
                                If row.RowState = DataRowState.Added Then .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output Else .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                            End With

                            CMD.ExecuteNonQuery()

                            ' The new identity is written back into the row's Serial column, so
                            ' the caller's table holds the database key afterwards.
                            If row.RowState = DataRowState.Added Then row(GetColumnName(EnumColumns.Serial)) = CMD.Parameters("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial is
                            ' taken from the original version. DeleteItem throws inside the
                            ' transaction on failure, which rolls back the whole batch here.
                            DeleteItem(CType(row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), Integer), DBTrans)
                    End Select
                Next
                If Not IsinTrans Then DBTrans.Commit() : DBTrans = Nothing : Conn.Close()
                Return True
            Catch ex As Exception
                LogError(ex, " ::ItemsAddOns.UpdateDataTable")
                ' As in DeleteSomeItems, only an owned transaction is rolled back and its
                ' connection disposed. A caller's transaction is left as it is after the throw.
                If IsinTrans Then Throw New Exception Else If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Conn.Dispose()
                Return False
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Runs GetDataTable without a transaction and without random order. Each row of the first
    ''' table is copied into an ItemsAddOnInfo, filling only the fields named in Cols; the rest keep
    ''' 0 or "". In row-number mode the count table is ignored. If the select failed, the DataSet
    ''' has no tables, Tables(0) throws, and the method returns Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = Nothing, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ItemsAddOnInfo)
        Dim ListObj As New List(Of ItemsAddOnInfo)
        Try
            For Each row As DataRow In Me.GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim TmpObj As New ItemsAddOnInfo()
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial : If Not IsDBNull(row(GetColumnName(col))) Then TmpObj.Serial = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Itemcode : If Not IsDBNull(row(GetColumnName(col))) Then TmpObj.Itemcode = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Status : If Not IsDBNull(row(GetColumnName(col))) Then TmpObj.Status = CType(row(GetColumnName(col)), Integer)
                        Case EnumColumns.Name : If Not IsDBNull(row(GetColumnName(col))) Then TmpObj.Name = CType(row(GetColumnName(col)), String)

                    End Select
                Next
                ListObj.Add(TmpObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: ItemsAddOns.GetListDataObj")
            ListObj = Nothing
        End Try
        Return ListObj
    End Function
    ''' <summary>
    ''' Builds a record in memory only. Nothing is read from or written to the database, and the
    ''' cache is not touched.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Status As Integer, ByVal Name As String) As ItemsAddOnInfo
        Dim Obj As New ItemsAddOnInfo
        With Obj
            .Serial = Serial
            .Itemcode = Itemcode
            .Status = Status
            .Name = Name
        End With
        Return Obj
    End Function

    ''' <summary>
    ''' As the default property, dao(serial) reads or writes Itemcode. The getter ignores UpdateDB,
    ''' UpdateInternalObj and DBTrans, and the LoadItem result passes through CheckLoaded before its
    ''' field is read. The setter writes only this column, with Serial placed in the SQL text as a
    ''' number and the value sent as a parameter.
    ''' </summary>
    Default Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' The cached record is returned when it holds this Serial. Otherwise a load happens,
            ' and LoadItem then caches the loaded record.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Itemcode
            Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Itemcode)
                Dim SqlStr As New StringBuilder("Update ItemsAddOns set ")

                SqlStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : InTrans = True
                Using CMD As New SqlCommand(SqlStr.ToString, Conn)

                    SqlStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then CMD.Transaction = DBTrans Else Conn.Open()
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then Conn.Close()
                    Catch ex As Exception
                        ' Outside a transaction a failed update is logged and rethrown, so the
                        ' cached value below is not changed.
                        If InTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ItemsAddOns.Itemcode")
                        ' The bare Throw keeps the original exception and its stack trace.
                        Throw
                    Finally
                        If Not (InTrans) Then Conn.Dispose()
                    End Try
                End Using
            End If
            ' The cache is updated after a successful database write, and also when UpdateDB is
            ' False, so then it can differ from the stored row.
            If UpdateInternalObj Then
                ' The cache is only updated, never loaded. If it is Nothing or holds a different
                ' Serial, nothing changes.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works like Itemcode, on the Status column. Reads return the cached value when the Serial
    ''' matches and otherwise load the row, replacing the cache. Writes update one column, and a
    ''' failed write is rethrown before the cache is changed.
    ''' </summary>
    Public Property [Status](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                Dim SqlStr As New StringBuilder("Update ItemsAddOns set ")

                ' Example: Serial 12 gives "Update ItemsAddOns set [Status]=@Status where
                ' Serial=12".
                SqlStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : InTrans = True
                Using CMD As New SqlCommand(SqlStr.ToString, Conn)

                    SqlStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then CMD.Transaction = DBTrans Else Conn.Open()
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then Conn.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ItemsAddOns.Status")
                        Throw
                    Finally
                        If Not (InTrans) Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern for the Name column. The string value goes through AddWithValue, so its SQL
    ''' type is inferred from the .NET string type.
    ''' </summary>
    Public Property [Name](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Name)
                Dim SqlStr As New StringBuilder("Update ItemsAddOns set ")

                SqlStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Conn As SqlConnection = Nothing
                Dim InTrans As Boolean = False
                If IsNothing(DBTrans) Then Conn = New SqlConnection(ConStr) Else Conn = DBTrans.Connection : InTrans = True
                Using CMD As New SqlCommand(SqlStr.ToString, Conn)

                    SqlStr = Nothing
                    CMD.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If InTrans Then CMD.Transaction = DBTrans Else Conn.Open()
                        CMD.ExecuteNonQuery()
                        If Not InTrans Then Conn.Close()
                    Catch ex As Exception
                        If InTrans Then Throw New Exception(ex.Message, ex)Else LogError(ex, " ::ItemsAddOns.Name")
                        Throw
                    Finally
                        If Not (InTrans) Then Conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Same cache rule as the other setters: a cache holding another Serial stays as it
                ' is.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property

#End Region
    ''' <summary>
    ''' Case Else covers values outside the enum. For example, CType(7, EnumColumns) returns "7".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Name : Return "Name"
            Case EnumColumns.NoColumnName : Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' Example: sort entries (Name, descending) and (Serial) with RandomResults give " order by
    ''' [Name] desc,[Serial],newid()". No entries with RandomResults give " order by newid() ". No
    ''' entries without it give an empty string, which adds nothing to the query.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim ReturnStr As New Text.StringBuilder
        With ReturnStr
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If ReturnStr.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return ReturnStr.ToString
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SqlStr As New StringBuilder
        If Not IsNothing(Filters) Then
            With SqlStr
                Dim pass As Boolean = True
                For Each C As Criteria In Filters
                    pass = True
                    ' A disabled range drops the whole criterion, including its connector and any
                    ' bracket it carries. A bracket pair must therefore not open or close on a
                    ' range that may be disabled.
                    If C.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(C.KeyValue) Then
                        pass = CType(C.KeyValue, SoftexDAO.RangeInfo).Enable
                    End If
                    If pass Then
                        Select Case C.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case C.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select

                        Select Case C.Operation
                            ' For Contains, the text from GetOperation is written before an
                            ' opening bracket. The column and ", " follow, then the parameter and
                            ' a closing bracket, giving the form X(Name, @Name0), where X is the
                            ' GetOperation text.
                            Case EnumOperation.Contains : .Append(GetOperation(C.Operation)).Append("(")
                        End Select
                        Select Case C.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(C.ColName))
                        End Select
                        Select Case C.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation 'Do nothing ,currently used for Between
                            Case Else
                                .Append(GetOperation(C.Operation))
                        End Select
                        Select Case C.DataType
                            Case EnumDataType.Txt
                                Select Case C.Operation
                                    Case EnumOperation.Contains
                                        ' A Contains value is first reshaped by GetSearchQuery, so
                                        ' "red car" with And_ is sent as "red And car".
                                        PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, GetSearchQuery(C.KeyValue.ToString, C.ContainsType)))

                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, C.KeyValue.ToString))
                                End Select
                                .Append("@").Append(GetColumnName(C.ColName)).Append(PList.Count - 1)
                            ' Integer lists and Int values are written directly into the SQL text
                            ' rather than sent as parameters.
                            Case EnumDataType.ListOfInteger : .Append(Me.GetSerialsStrFromList(C.KeyValue))
                            Case EnumDataType.Int : .Append(CType(C.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If pass Then
                                    With CType(C.KeyValue, RangeInfo)
                                        ' Each range bound gets its own parameter, with " And "
                                        ' between them.
                                        PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, .ToValue))
                                        ' Example: a range on Itemcode, with one entry already in
                                        ' PList, adds @Itemcode1 and @Itemcode2 and writes
                                        ' "@Itemcode1 And @Itemcode2".
                                        SqlStr.Append("@").Append(GetColumnName(C.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(C.ColName)).Append(PList.Count - 1)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type sends KeyValue as a parameter whose SQL type
                                ' is inferred. No_DATA writes no value at all.
                                PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, C.KeyValue))
                                .Append("@").Append(GetColumnName(C.ColName)).Append(PList.Count - 1)
                        End Select

                        Select Case C.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case C.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return SqlStr.ToString
    End Function
    ''' <summary>
    ''' Builds a full-text term from space-separated words. "red car" with And_ gives "red And car".
    ''' A word with an odd number of double quotes toggles phrase mode, where words are joined by "
    ''' near ": "big red" in quotes gives "big near red" in quotes. No separator is written next to
    ''' a lone quote.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim ReturnStr As New StringBuilder
        Dim W() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Integer = 0
        Dim _near As Boolean = False
        With ReturnStr
            Do While I < W.Length
                If I <> 0 Then
                    If _near Then
                        ' The separator depends on the phrase state left by the previous word. So
                        ' the word that closes a phrase is still joined with " near ", and the
                        ' word after it with And or Or. Example: "big red" car with And_ gives
                        ' "big near red" And car.
                        If W(I - 1) <> """" And W(I) <> """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If

                End If
                ' The quote count is the length lost when quotes are removed. "big has one quote
                ' and toggles the phrase state, while "x" has two and does not.
                If (W(I).Length - W(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If _near Then _near = False Else _near = True
                End If
                ReturnStr.Append(W(I))
                I = I + 1
            Loop
        End With
        Return ReturnStr.ToString()
    End Function
    ''' <summary>
    ''' Removes each listed word, digit and single letter as a whole word, ignoring case, together
    ''' with at most one whitespace on each side. Whitespace runs are then collapsed and the result
    ''' trimmed. Example: "The 2 red cars" becomes "red cars", while the 2 in "42" stays, because \b
    ''' needs a word boundary on both sides.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim Pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|" + _
           "between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|" + _
           "has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|" + _
           "make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|" + _
           "our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|" + _
           "the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|" + _
           "very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|" + _
           "you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim Result As String = Text.RegularExpressions.Regex.Replace(s, Pattern, " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        Result = Text.RegularExpressions.Regex.Replace(Result, "\s+", " ")
        Return Result.Trim()
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set on the first dispose, so later calls do nothing.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Disposing only drops the cached record. Connections are created and released within each
        ' call, so this instance holds none between calls.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region
End Class
