' Gives data access to the Loans table. It loads one row into a LoanInfo, inserts or updates a
' row, deletes rows by serial or by filter, runs filtered, sorted, paged or grouped queries, and
' writes a whole DataTable back. Every SQL string, parameter name and DataRow lookup is built
' through GetColumnName from EnumColumns, so the enum and that mapping must match the table.
' Getfilters turns Criteria into a WHERE fragment and fills the parameter list that GetDataTable
' attaches to its command. The writers take an optional SqlTransaction: with one they run on its
' connection and leave it open, and without one they open and dispose their own. One cached
' LoanInfo per instance is shared by LoadItem and the per-column properties.
Imports Telerik.WinControls.UI
Imports System.Text
Imports System.Data.SqlClient
Imports System.Text.RegularExpressions

''' <summary>
''' Each instance holds at most one cached LoanInfo, and disposing it drops that cache.
''' </summary>
Public Class Loans_DAO
Inherits SoftexDAO
Implements IDisposable

    ''' <summary>
    ''' Both values go straight to the base constructor, and nothing else is set up, so the cache
    ''' starts empty.
    ''' </summary>
    Public Sub New(_ConStr As String, _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' One Loans row in memory. The strings start as "" rather than Nothing, so a row read with
    ''' NULL Name or Remarks shows empty text. The numeric fields stay 0 and Servernow keeps the
    ''' Date default when their column is NULL.
    ''' </summary>
    Public Class LoanInfo
        Public Name As String = ""
        Public Serial As Int32
        Public Status As Int32
        Public Remarks As String = ""
        Public Code As Int32
        Public Branch As Int32
        Public Scode As Int32
        ''' <summary>
        ''' SaveData never writes this column. It is read back by LoadItem and GetListDataObj and
        ''' can be written alone through the Servernow property.
        ''' </summary>
        Public Servernow As Date
    End Class

    ''' <summary>
    ''' Logical column ids. GetColumnName maps each one to the exact name used in SQL text, in
    ''' parameter names and in DataRow lookups.
    ''' </summary>
    Public Enum EnumColumns
        Name = 0
        Serial = 1
        Status = 2
        Remarks = 3
        Code = 4
        Branch = 5
        Scode = 6
        Servernow = 7

        ''' <summary>
        ''' Used by a filter that writes no column name. GetColumnName returns an empty string for
        ''' it, so Getfilters emits only the operator and value.
        ''' </summary>
        NoColumnName = 8
    End Enum

    ''' <summary>
    ''' Shadows hides any base member with this name, so inside this class DeleteItem's return type
    ''' is this two-value enum.
    ''' </summary>
    Shadows Enum EnumDeleteLoan
        Error_ = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' One condition for Getfilters. ConditionType is written before the condition, and the text
    ''' follows the fixed "Serial&lt;&gt;0" clause in GetDataTable, so the first criterion normally
    ''' uses And_ or OR_. Position adds an opening or closing bracket, and ContainsType picks the
    ''' word connector that GetSearchQuery uses.
    ''' </summary>
    Public Class Criteria

        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' The type it must hold depends on DataType: a RangeInfo for RangeValues, a value
        ''' GetSerialsStrFromList accepts for ListOfInteger, a value CInt can convert for Int, and
        ''' anything with a usable ToString for Txt.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or

        ''' <summary>
        ''' Leaves every field at its default so the caller can set them one at a time.
        ''' </summary>
        Public Sub New()

        End Sub

        ''' <summary>
        ''' The defaults put the condition after the previous one with AND, with no brackets, and
        ''' join Contains search words with AND.
        ''' </summary>
        Public Sub New(Column As EnumColumns, DataType_ As EnumDataType, ByVal Value As Object, Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry. GetSortQuery keeps the list order, so the first item is the primary sort
    ''' key.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(Col As EnumColumns, Optional IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Reads one row by Serial. A missing row gives a LoanInfo whose Serial stays 0, and a database
    ''' error gives Nothing. Either result replaces the cache when UpdateInternalObj is True, so a
    ''' failed read also empties the cache.
    ''' </summary>
    Public Function LoadItem(Serial As Int32, Optional UpdateInternalObj As Boolean = True) As LoanInfo
        Dim DataObj_ As New LoanInfo
        Using conn As New SqlConnection(ConStr)
            ' The columns are read by name below, so select * must keep returning every column
            ' that GetColumnName names.
            Using cmd As New SqlCommand("select * from [Loans] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", conn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    conn.Open()
                    Dim dr = cmd.ExecuteReader()
                    If dr.Read Then
                        ' Serial is copied from the argument only after a row is found, so a
                        ' Serial of 0 on the result marks a miss.
                        DataObj_.Serial = Serial
                        ' A NULL column keeps the LoanInfo default. Each non-NULL value converts
                        ' implicitly from Object to the field's type.
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Name))) Then DataObj_.Name = dr(GetColumnName(EnumColumns.Name))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Status))) Then DataObj_.Status = dr(GetColumnName(EnumColumns.Status))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Remarks))) Then DataObj_.Remarks = dr(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Code))) Then DataObj_.Code = dr(GetColumnName(EnumColumns.Code))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Branch))) Then DataObj_.Branch = dr(GetColumnName(EnumColumns.Branch))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Scode))) Then DataObj_.Scode = dr(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Servernow))) Then DataObj_.Servernow = dr(GetColumnName(EnumColumns.Servernow))
                    End If
                    dr.Close()
                    dr = Nothing
                    conn.Close()
                Catch ex As Exception
                    LogError(ex, " :: Loans.LoadItem")
                    ' Nothing marks a failed read, which is different from a missing row, where a
                    ' default object still comes back.
                    DataObj_ = Nothing
                End Try
            End Using
        End Using
        ' Runs after the Using blocks end, so the cache is set on the error path as well, to
        ' Nothing in that case.
        If UpdateInternalObj Then
            DataObj = DataObj_
        End If
        Return DataObj_
    End Function

    ''' <summary>
    ''' Serial 0 inserts a new row and returns its identity, and any other Serial updates that row.
    ''' On success the result carries the serial. Otherwise it carries 0 with SavedBefore when the
    ''' SqlException number is 2601, or 0 with Error_ for any other failure.
    ''' </summary>
    Public Function SaveData(Serial As Int32, Name As String, Status As Int32, Remarks As String, Code As Int32, Branch As Int32, Scode As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Result As New SaveResult
        Dim conn As SqlConnection = Nothing
        ' True when running on the caller's transaction. In that case this method never opens,
        ' closes or disposes the connection.
        Dim Blnkeeptransopen As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            Blnkeeptransopen = True
        End If
        Dim str As New StringBuilder
        If Serial = 0 Then
            ' Insert path: the six data columns without Serial, with @@identity copied into the
            ' output parameter @newcode. For Serial 0 and Name "A", a row is added and its new key
            ' becomes the result's serial.
            str.Append("Insert Into Loans (").Append("[" & GetColumnName(EnumColumns.Name)).Append("],").Append("[" & GetColumnName(EnumColumns.Status)).Append("],").Append("[" & GetColumnName(EnumColumns.Remarks)).Append("],").Append("[" & GetColumnName(EnumColumns.Code)).Append("],").Append("[" & GetColumnName(EnumColumns.Branch)).Append("],").Append("[" & GetColumnName(EnumColumns.Scode)).Append("]) Values (").Append("@Name,").Append("@Status,").Append("@Remarks,").Append("@Code,").Append("@Branch,").Append("@Scode) set @newcode=@@identity")
        Else
            ' Update path: the same six columns, matched by Serial. Neither path touches
            ' Servernow.
            str.Append("UPDATE Loans SET [").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name,").Append("[" & GetColumnName(EnumColumns.Status)).Append("]= @Status,").Append("[" & GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,").Append("[" & GetColumnName(EnumColumns.Code)).Append("]= @Code,").Append("[" & GetColumnName(EnumColumns.Branch)).Append("]= @Branch,").Append("[" & GetColumnName(EnumColumns.Scode)).Append("]= @Scode").Append(" where Serial=@Serial")
        End If

        Using cmd As New SqlCommand(str.ToString, conn)
            str = Nothing
            cmd.CommandType = CommandType.Text

            With cmd.Parameters
                ' Names are "@" plus the column name, so they match the placeholders above only
                ' because GetColumnName returns those exact names. All seven, plus @newcode, are
                ' added on both paths even where the statement does not refer to them.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Code), Code)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            ' A command on a connection with a pending local transaction must carry that
            ' transaction, so it is attached before running.
            If Blnkeeptransopen Then cmd.Transaction = DBTrans
            Try
                If Not Blnkeeptransopen Then conn.Open()
                cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Only the insert fills @newcode. Its value is converted into Serial, which
                    ' the result then carries.
                    Serial = cmd.Parameters("@newcode").Value
                End If
                If Not Blnkeeptransopen Then conn.Close()
                Result.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Loans.SaveData")
                If ex.Number = 2601 Then
                    Result.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Result.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Loans.SaveData")
                Result.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection this call created is disposed. A transaction's connection
                ' stays with the caller.
                If Not Blnkeeptransopen Then conn.Dispose()
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Shadows hides the same-named member of SoftexDAO. Outside a transaction, failure returns
    ''' Error_. Inside one it throws so the enclosing transaction can be rolled back. A Serial with
    ''' no row still counts as Success.
    ''' </summary>
    Public Shadows Function DeleteItem(Serial As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteLoan
        Dim Result As New EnumDeleteLoan
        Dim conn As SqlConnection = Nothing
        Dim Blnkeeptransopen As Boolean = False

        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            Blnkeeptransopen = True
        End If

        ' Serial is passed as a parameter, and a Serial with no row affects zero rows.
        Using cmd As New SqlCommand("DELETE FROM Loans WHERE Serial=@Serial", conn)
            cmd.CommandType = CommandType.Text

            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                ' Either joins the caller's transaction or opens a private connection, never both.
                If Blnkeeptransopen Then cmd.Transaction = DBTrans Else conn.Open()
                cmd.ExecuteNonQuery()
                If Not Blnkeeptransopen Then conn.Close()
                Result = EnumDeleteLoan.Success
            Catch ex As Exception
                LogError(ex, " ::Loans.DeleteItem")
                ' The thrown exception has no message, so the original error is found only through
                ' LogError.
                If Blnkeeptransopen Then Throw New Exception()
                Result = EnumDeleteLoan.Error_
            Finally
                ' The caller's connection is left open for the rest of its transaction.
                If Not Blnkeeptransopen Then conn.Dispose()
            End Try

        End Using
        Return Result
    End Function

    ''' <summary>
    ''' Deletes every listed serial or none. Without DBTrans a transaction is begun here, and
    ''' because DBTrans is ByRef it is also held in the caller's variable during the call and set
    ''' back to Nothing once finished. An empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(Serials As List(Of Int32), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim conn As SqlConnection = Nothing
        Dim Blnkeeptransopen As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            Blnkeeptransopen = True
        End If

        Try
            If Not Blnkeeptransopen Then
                conn.Open()
                ' The transaction begun here lands in the ByRef DBTrans, and the loop passes that
                ' same variable to DeleteItem. Each delete therefore joins it, and a failing
                ' delete throws instead of returning Error_.
                DBTrans = conn.BeginTransaction()
            End If

            Dim Serial As Int32
            For Each Serial In Serials
                ' In a transaction DeleteItem throws on failure. This check also raises if it ever
                ' returns anything but Success, and both paths reach the rollback below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteLoan.Success Then
                    Throw New Exception
                End If
            Next

            ' Commits only a transaction begun here. The caller finishes its own transaction.
            If Not Blnkeeptransopen Then
                DBTrans.Commit()
                DBTrans = Nothing
                conn.Close()
            End If
            Result = True

        Catch ex As Exception
            LogError(ex, " ::Loans.DeleteSomeItems")
            Result = False
            ' With a caller's transaction an exception with no message goes up and nothing is
            ' rolled back here, so the caller has to roll back.
            If Blnkeeptransopen Then Throw New Exception
            ' The variable is still Nothing when opening the connection failed before
            ' BeginTransaction, so no rollback is attempted then.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            conn.Dispose()
        End Try

        Return Result
    End Function

    ''' <summary>
    ''' Selects the serials that match Filters, under the same Serial&lt;&gt;0 clause GetDataTable
    ''' always adds, then deletes them all or none through the list overload. It returns False when
    ''' no table came back, for example after a logged query error with no transaction. No matching
    ''' rows gives an empty list, which the list overload reports as True.
    ''' </summary>
    Public Function DeleteSomeItems(Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Int32)

        Dim DRow As DataRow
        ' Only Serial is selected, with no paging, count, sort, random order or grouping. The read
        ' runs on the caller's transaction when there is one, so it sees that transaction's own
        ' earlier changes.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , False, , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each DRow In Ds.Tables(0).Rows
            ' The row is read by column name, so Serial must stay in Cols.
            Serials.Add(DRow(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then Result = True

        Return Result
    End Function

    ''' <summary>
    ''' Builds one SELECT over Loans from the chosen columns, filters, grouping and sort, and
    ''' returns the rows as table d0. With paging enabled it wraps the select in a CTE named tbl
    ''' that adds a RowNumber column. It then returns the requested page as d0 and the total row
    ''' count as d1. Errors are logged. Without a transaction the DataSet is returned anyway. With a
    ''' transaction the error is rethrown.
    ''' </summary>
    Public Function GetDataTable(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional RowNumber As RangeInfo = Nothing, Optional ResultsCount As Int32 = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional RandomResults As Boolean = False, Optional GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim Sql As New StringBuilder()
        Dim PList As New List(Of SqlParameter)
        Dim Blnwithrownumbers As Boolean = False
        If Not IsNothing(RowNumber) Then
            ' Paging is used only when a RangeInfo is given and enabled. Otherwise RowNumber is
            ' ignored.
            If RowNumber.Enable Then Blnwithrownumbers = True
        End If
        With Sql
            If Blnwithrownumbers Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, a ResultsCount above 0 becomes TOP n in this select. With paging
                ' it is applied to the outer select instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            For Each Col In Cols
                ' Each column is followed by a comma. In paged mode that comma leads into the
                ' Row_number column, and otherwise the last comma is removed below.
                .Append(GetColumnName(Col)).Append(",")
            Next

            If Blnwithrownumbers Then
                .Append("Row_number() over ( order by ")
                ' Starts True and becomes False when no sort columns were given, which sends
                ' control to the serial fallback below.
                Dim Blnhaveorder As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", and that prefix is
                        ' cut so only the column list goes inside OVER. For one descending
                        ' SortColumn on Code, "[Code] desc" is appended. RandomResults counts here
                        ' only when sort columns exist, because the empty case never calls
                        ' GetSortQuery.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        Blnhaveorder = False
                    End If
                Else
                    Blnhaveorder = False
                End If

                If Not Blnhaveorder Then
                    ' EnumColumns always contains Serial, so without sort columns the rows are
                    ' numbered by serial. The Cols(0) fallback is reached only when a group by
                    ' leaves serial out.
                    Dim ColsNames() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Int32 = 0 To ColsNames.Length - 1
                        If ColsNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            Blnhaveorder = True
                            Exit For
                        End If
                    Next
                    ' Reached when GroupBy is set and leaves Serial out. Cols(0) must then exist,
                    ' because an empty Cols throws here before any query runs.
                    If Blnhaveorder = False Then .Append(GetColumnName(Cols(0)))
                End If

                .Append(") as 'RowNumber'")

            Else
                ' Non-paged: drops the comma after the last selected column.
                .Remove(.Length - 1, 1)
            End If
            ' Every query leaves out Serial 0. Each filter appended next must start with its own
            ' AND or OR to follow this clause.
            .Append(" From [Loans] where " & GetColumnName(EnumColumns.Serial) & "<>0 ")

            .Append(Getfilters(Filters, PList))
            ' The group-by names are joined with commas and the last comma is removed. Cols must
            ' list only what the server accepts under that grouping.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each Col In GroupBy
                        .Append(GetColumnName(Col)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If

            End If
            If Not Blnwithrownumbers Then
                ' Non-paged: the ORDER BY, if any, closes the single statement.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Snapshot of "with tbl as (...)select " taken before TOP and the outer clauses.
                ' It is reused below to build a count query over the same CTE.
                Dim sqlcount As String = .ToString
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Row_number starts at 1 and BETWEEN includes both ends, so From 11 To 20
                    ' returns the second page of ten rows.
                    .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                End If
                .Append(" order by RowNumber")
                ' The second statement counts every row in tbl, ignoring the page and
                ' ResultsCount, so the total reaches the caller in table d1, column RowsCount.
                .Append(";").Append(sqlcount).Append(" count(*) as RowsCount from tbl")
                sqlcount = Nothing
            End If
        End With

        Dim Ds As New DataSet("D")
        Dim conn As SqlConnection = Nothing
        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            ' The caller's connection is used as it is. SqlDataAdapter.Fill opens a closed
            ' connection and closes it again afterwards, and leaves an open one open, so no Open
            ' call is needed.
            conn = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(Sql.ToString, conn)
            Sql = Nothing
            If PList.Count > 0 Then
                For Each par In PList
                    ' The parameters Getfilters built through its ByRef list move onto the
                    ' command. They were numbered while the SQL was written, so the names in the
                    ' text and in the list agree.
                    cmd.Parameters.Add(par)
                Next
                PList.Clear()
            End If
            PList = Nothing

            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans

            Using oAdapter As New SqlDataAdapter(cmd)
                Try
                    oAdapter.Fill(Ds)
                    For i As Int32 = 0 To Ds.Tables.Count - 1
                        ' The tables are renamed d0, d1 and so on, so callers can reach the page
                        ' and the count by fixed names.
                        Ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Loans.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        ' With a transaction the full text of the original error is rethrown so
                        ' the caller can roll back. Without one the caller gets a DataSet that may
                        ' hold no tables.
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return Ds
    End Function

#Region "Update Data Table"
    ''' <summary>
    ''' Writes the added, modified and deleted rows of Tablex back to Loans in one transaction.
    ''' Added rows are inserted with the listed Columns and get their new Serial written into the
    ''' row. Modified rows are updated by PrimaryColumn, and deleted rows go through DeleteItem by
    ''' their original Serial. Unchanged and detached rows are skipped. AcceptChanges is not called,
    ''' so the rows keep their states afterwards.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, Columns As List(Of EnumColumns), PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Result_ As Boolean = False
        Dim SqlInsert As New StringBuilder("Insert Into Loans (")
        Dim SqlUpdate As New StringBuilder("Update Loans set ")
        Dim SqlValues As New StringBuilder
        ' Both statements are built once from Columns. For Columns {Name, Code} and PrimaryColumn
        ' Serial this gives "Insert Into Loans ([Name],[Code]) values (@Name,@Code); set
        ' @newcode=@@identity" and "Update Loans set Name=@Name,Code=@Code where Serial=@Serial".
        For Each Col In Columns
            SqlInsert.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If SqlValues.Length <> 0 Then SqlValues.Append(",")
            SqlValues.Append("@" & GetColumnName(Col))
            SqlUpdate.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        SqlInsert.Remove(SqlInsert.Length - 1, 1)
        SqlInsert.Append(") values (").Append(SqlValues.ToString).Append("); set @newcode=@@identity")
        SqlValues = Nothing
        SqlUpdate.Remove(SqlUpdate.Length - 1, 1)
        SqlUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim conn As SqlConnection = Nothing
        Dim Blnkeeptransopen As Boolean = False
        If IsNothing(DBTrans) Then
            conn = New SqlConnection(ConStr)
        Else
            conn = DBTrans.Connection
            Blnkeeptransopen = True
        End If
        Using cmd As New SqlCommand("", conn)
            Try
                If Not Blnkeeptransopen Then
                    conn.Open()
                    ' A transaction begun here lands in the ByRef DBTrans, so DeleteItem below
                    ' joins it and throws on failure instead of returning Error_.
                    DBTrans = conn.BeginTransaction()
                End If
                ' One command serves every row. Only its text and parameters change per row.
                cmd.Transaction = DBTrans

                For Each Drow As DataRow In Tablex.Rows
                    Select Case Drow.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Drow.RowState = DataRowState.Added Then
                                cmd.CommandText = SqlInsert.ToString
                            Else
                                cmd.CommandText = SqlUpdate.ToString
                            End If

                            With cmd.Parameters
                                ' Clears the previous row's parameters so the names do not repeat.
                                .Clear()

                                For Each Col In Columns
                                    ' Values come from the row's current version, and a DBNull
                                    ' cell is sent as a SQL NULL.
                                    .AddWithValue("@" & GetColumnName(Col), Drow(GetColumnName(Col)))
                                Next
                                If Drow.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The update's key parameter is added after the columns. An
                                    ' insert gets only the output @newcode instead.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Drow(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            cmd.ExecuteNonQuery()

                            If Drow.RowState = DataRowState.Added Then
                                ' The new identity goes into the row's Serial column whatever
                                ' PrimaryColumn is.
                                Drow(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If

                        Case DataRowState.Deleted
                            ' A deleted row can be read only through its Original version. The
                            ' result is not checked because, inside this transaction, DeleteItem
                            ' throws on failure.
                            DeleteItem(Drow(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not Blnkeeptransopen Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    conn.Close()
                End If
                ' Returns from inside the Try, after the commit when the transaction is local.
                Return True
            Catch ex As Exception
                LogError(ex, " ::Loans.UpdateDataTable")
                Result_ = False
                If Blnkeeptransopen Then Throw New Exception
                ' Rolling back the local transaction saves nothing from the table. Serial values
                ' already written into inserted rows stay in the DataTable.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                conn.Dispose()
            End Try
        End Using
        Return Result_
    End Function
#End Region

    ''' <summary>
    ''' Runs GetDataTable and maps each row of its first table to a LoanInfo, copying only the
    ''' columns in Cols while the other fields keep their defaults. Any error, including a query
    ''' that returned no table, is logged and gives Nothing. Zero rows give an empty list.
    ''' RandomResults stays False and no transaction is used.
    ''' </summary>
    Public Function GetListDataObj(Cols As List(Of EnumColumns), Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional GroupBy As List(Of EnumColumns) = Nothing) As List(Of LoanInfo)
        Dim MList As New List(Of LoanInfo)
        Try
            ' With paging, the second table holding the count is ignored, and only the page rows
            ' are mapped.
            For Each drow As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim rfound As New LoanInfo
                ' Reads by GetColumnName, so this loop must use the same Cols that was passed to
                ' the query, as it does here.
                For Each Col In Cols
                    Select Case Col
                        Case EnumColumns.Name
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Name = drow(GetColumnName(Col))
                        Case EnumColumns.Serial
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Serial = drow(GetColumnName(Col))
                        Case EnumColumns.Status
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Status = drow(GetColumnName(Col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Remarks = drow(GetColumnName(Col))
                        Case EnumColumns.Code
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Code = drow(GetColumnName(Col))
                        Case EnumColumns.Branch
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Branch = drow(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Scode = drow(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(drow(GetColumnName(Col))) Then rfound.Servernow = drow(GetColumnName(Col))
                    End Select
                Next
                MList.Add(rfound)
            Next
        Catch ex As Exception
            LogError(ex, " :: Loans.GetListDataObj")
            MList = Nothing
        End Try
        Return MList
    End Function

    ''' <summary>
    ''' Builds a LoanInfo from values without touching the database or the cache. The local DataObj
    ''' hides the cached field of the same name.
    ''' </summary>
    Public Function GetObject(Name As String, Serial As Int32, Status As Int32, Remarks As String, Code As Int32, Branch As Int32, Scode As Int32, Servernow As Date) As LoanInfo
        Dim DataObj As New LoanInfo
        With DataObj
            .Name = Name
            .Serial = Serial
            .Status = Status
            .Remarks = Remarks
            .Code = Code
            .Branch = Branch
            .Scode = Scode
            .Servernow = Servernow
        End With
        Return DataObj
    End Function

    ''' <summary>
    ''' Default member, so loans(serial) reads or writes Name. The getter returns the cached DataObj
    ''' when it holds this Serial. Otherwise it loads Serial, which also caches that row.
    ''' </summary>
    Default Public Property Name(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            ' A cache that holds a miss has Serial 0, so it answers only a request for Serial 0.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                ' This LoadItem call refreshes the cache, and its result passes through
                ' CheckLoaded with the requested Serial before Name is read.
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(value As String)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Name)
                ' The new value travels as a parameter, and the Int32 Serial is written into the
                ' text. For Serial 5 this gives "Update Loans set [Name]=@Name where Serial=5".
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        ' Either joins the caller's transaction or opens a private connection.
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is raised, carried by a new
                        ' Exception, so the caller can roll back, and nothing is logged on that
                        ' path. Outside a transaction the error is logged and rethrown.
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Name")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            ' Runs only when the write above succeeded or UpdateDB is False. On an empty cache, or
            ' one holding another Serial, it leaves the cache as it is, so the next get loads the
            ' row.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Name: the cached value is used only for its own Serial, and the same
    ''' transaction and cache rules apply. The same holds for the properties below.
    ''' </summary>
    Public Property Status(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                ' Same miss path as Name. The LoadItem call replaces the cache before Status is
                ' read.
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(value As Int32)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Status)
                ' For Serial 7 the text is "Update Loans set [Status]=@Status where Serial=7".
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Status")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Remarks is text, and LoanInfo starts it as "", so a NULL in the database reads back as
    ''' empty.
    ''' </summary>
    Public Property Remarks(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(value As String)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Remarks)
                ' The value is sent as a parameter, so any text, quotes included, reaches the
                ' column unchanged.
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Remarks")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 column, so a NULL in the database reads back as 0 through LoadItem.
    ''' </summary>
    Public Property Code(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Code
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Code
            End If
        End Get
        Set(value As Int32)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Code)
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Code")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Changes the cache only when it already holds this Serial.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 column that works like Code, with a NULL read back as 0.
    ''' </summary>
    Public Property Branch(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Branch
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Branch
            End If
        End Get
        Set(value As Int32)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Branch)
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Branch")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Branch = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Int32 column that works like Code. This setter and UpdateDataTable can change it outside
    ''' SaveData's full-row write.
    ''' </summary>
    Public Property Scode(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(value As Int32)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Scode)
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Scode")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' SaveData does not write this column, so this setter and UpdateDataTable are the ways to
    ''' change it here. A NULL reads back as the Date default.
    ''' </summary>
    Public Property Servernow(Serial As Int32, Optional UpdateDB As Boolean = True, Optional UpdateInternalObj As Boolean = True, Optional DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(value As Date)
            If UpdateDB Then
                Dim Sql As New StringBuilder("Update Loans set ")
                Dim mycolumn As String = GetColumnName(EnumColumns.Servernow)
                ' For Serial 9 the text is "Update Loans set [Servernow]=@Servernow where
                ' Serial=9". AddWithValue takes the SQL type from the Date value.
                Sql.Append("[").Append(mycolumn).Append("]=@").Append(mycolumn).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim conn As SqlConnection = Nothing
                Dim BlnkeeptransOpen As Boolean = False
                If IsNothing(DBTrans) Then
                    conn = New SqlConnection(ConStr)
                Else
                    conn = DBTrans.Connection
                    BlnkeeptransOpen = True
                End If

                Using cmd As New SqlCommand(Sql.ToString, conn)
                    Sql = Nothing
                    cmd.Parameters.AddWithValue("@" & mycolumn, value)
                    Try
                        If BlnkeeptransOpen Then cmd.Transaction = DBTrans Else conn.Open()
                        cmd.ExecuteNonQuery()
                        If Not BlnkeeptransOpen Then conn.Close()
                    Catch ex As Exception
                        If BlnkeeptransOpen Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Loans.Servernow")
                        Throw
                    Finally
                        If Not BlnkeeptransOpen Then conn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Servernow
                Return "Servernow"

            Case EnumColumns.NoColumnName
                Return ""

            ' Reached only by an integer cast to EnumColumns outside the listed values. ToString
            ' then returns that number as text.
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Returns "" when there are no sort columns and RandomResults is False. Otherwise the text
    ''' starts with " order by ", which GetDataTable either appends or trims. Name ascending then
    ''' Code descending, with RandomResults, gives " order by [Name],[Code] desc,newid()".
    ''' RandomResults alone gives " order by newid() ".
    ''' </summary>
    Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional RandomResults As Boolean = False) As String
        Dim Res As New StringBuilder
        With Res
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each Col In SortCols
                        .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                    Next
                    ' Removes the comma after the last sort column.
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                If Res.Length > 0 Then
                    ' Random order is added after the given columns, so it only breaks ties
                    ' between rows.
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Res.ToString
    End Function

    ''' <summary>
    ''' Turns each Criteria, in list order, into SQL text. Values go into PList as numbered
    ''' parameters, or into the text itself for Int and ListOfInteger. Each applied criterion writes
    ''' a connector, an optional "(", the column, the operator text and the value, then an optional
    ''' ")". Filters set to Nothing give "".
    ''' </summary>
    Private Function Getfilters(Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Res As New StringBuilder
        If Not IsNothing(Filters) Then
            With Res
                Dim Blnapply As Boolean = True
                For Each Filter As Criteria In Filters
                    Blnapply = True
                    ' A disabled RangeInfo drops the whole criterion, connector and brackets
                    ' included. A criterion that carries a bracket should therefore not be a range
                    ' that can be off.
                    If Filter.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Filter.KeyValue) Then
                            Blnapply = CType(Filter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If Blnapply = True Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        Select Case Filter.Operation
                            ' For Contains, the operation text opens a call whose two arguments
                            ' are the column and the value, closed by the ")" written after the
                            ' value.
                            Case EnumOperation.Contains : .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Filter.ColName))
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                'Special operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' Parameters are named after the column and numbered by
                                        ' their place in PList, so one column may carry several
                                        ' Txt filters.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue.ToString))
                                End Select
                                ' PList.Count - 1 is the index just used, so the text names the
                                ' parameter just added. With two parameters already in PList, a
                                ' Txt filter on Name writes "@Name2".
                                .Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' GetSerialsStrFromList turns the list into text, which is written
                                ' straight after the operator with no parameter.
                                .Append(GetSerialsStrFromList(Filter.KeyValue))
                            Case EnumDataType.Int
                                ' The value is converted with CInt and written into the text as a
                                ' literal.
                                .Append(CInt(Filter.KeyValue))
                            Case EnumDataType.RangeValues
                                If Blnapply Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' Emits two parameters, for example "@Code0 And @Code1",
                                        ' directly after the operator text written above.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .ToValue))
                                        Res.Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 2).Append(" And @").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type is sent as a parameter whose SQL type is
                                ' taken from the value.
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                                .Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains : .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return Res.ToString
    End Function

    ''' <summary>
    ''' Turns free search text into the value string for the Contains operation. Words outside
    ''' double quotes are joined by " And " or " Or " according to ContainsType, with nothing for
    ''' any other value, and words inside a quoted phrase are joined by " near ". For red "big car"
    ''' fast with And_ the result is: red And "big near car" And fast. An empty or all-space input
    ''' returns "".
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim StrResult As New StringBuilder
        ' Splits on spaces, dropping the empty tokens that repeated spaces would give.
        Dim Strarr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Int32 = 0
        Dim InDoubleQuotes As Boolean = False

        With StrResult
            While i < Strarr.Length
                If i <> 0 Then
                    If InDoubleQuotes Then
                        ' Inside a phrase, a token that is only a double quote gets no " near "
                        ' before or after it. A separate closing quote therefore attaches with no
                        ' connector at all.
                        If Not Strarr(i - 1) = """" And Not Strarr(i) = """" Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                            Case Else
                        End Select
                    End If
                End If
                ' The quote state flips, for a token with an odd number of quotes, after the
                ' connector for this token was chosen. The connector before an opening token
                ' therefore follows the outside rule.
                If (Strarr(i).Length - Strarr(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InDoubleQuotes Then
                        InDoubleQuotes = False
                    Else
                        InDoubleQuotes = True
                    End If
                End If
                StrResult.Append(Strarr(i))
                i += 1
            End While
        End With
        Return StrResult.ToString
    End Function

    ''' <summary>
    ''' Removes listed common English words, each single letter and each single digit, matched
    ''' case-insensitively as whole words along with one optional whitespace character on each side.
    ''' It then collapses runs of whitespace and trims. "The Big car" becomes "Big car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim noiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|" + "another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|" + "being|between|both|but|by|came|can|come|could|did|do|does|" + "each|else|for|from|get|got|has|had|he|have|her|here|him|" + "himself|his|how|if|in|into|is|it|its|just|like|make|many|me|" + "might|more|most|much|must|my|never|no|now|of|on|only|or|" + "other|our|out|over|re|said|same|see|should|since|so|some|" + "still|such|take|than|that|the|their|them|then|there|these|" + "they|this|those|through|to|too|under|up|use|very|want|was|" + "way|we|well|were|what|when|where|which|while|who|will|with|" + "would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|" + "y|z)" + "\b\s?"

        Dim modified_s As String

        ' Each match becomes one space so neighbouring words do not fuse. The next step collapses
        ' the extra spaces.
        modified_s = (Regex.Replace(s, noiseWords, " ", RegexOptions.IgnoreCase))

        ' remove any duplicate spaces
        modified_s = (Regex.Replace(modified_s, "\s+", " "))

        ' Trims the spaces left where a removed word began or ended the text.
        Return modified_s.Trim()
    End Function


#Region "IDisposable Support"
    ''' <summary>
    ''' Clears the cache on the first call only, and disposedValue makes later calls skip it. The
    ''' disposing argument is not consulted.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Runs the cleanup, then tells the garbage collector that no finalizer call is needed for this
    ''' object.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region


    ''' <summary>
    ''' One cache per DAO instance, shared by LoadItem and the column properties. The properties use
    ''' it only for its own Serial.
    ''' </summary>
    Private DataObj As LoanInfo = Nothing
    ''' <summary>
    ''' Read and set only by Dispose(Boolean).
    ''' </summary>
    Private disposedValue As Boolean = False
End Class
