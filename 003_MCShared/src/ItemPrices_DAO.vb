' Reads and writes rows of the ItemPrices table in SQL Server through ADO.NET: one row by Serial,
' many rows chosen by filter lists, or the pending changes of a DataTable. SQL text is built from
' the names GetColumnName returns, with filter conditions and their SqlParameters from Getfilters
' and ordering from GetSortQuery. Each statement runs either on a new connection made from ConStr
' or on the connection of a transaction the caller passes in; in the second case opening, commit
' and rollback are left to the caller. When such a shared transaction fails, DeleteItem,
' DeleteSomeItems, GetDataTable, UpdateDataTable and the column property setters throw, while
' SaveData and UpdateData report the failure only through their return value. One loaded row is
' cached in DataObj: LoadItem fills it, the per-column properties read it when it holds the
' requested Serial and patch it after a write, and Dispose clears it.
Imports System.Text
Imports System.Data.SqlClient
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Public Class ItemPrices_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Passes the connection string and database name to SoftexDAO. Every query below makes a new
    ''' connection from the inherited ConStr unless it is given a transaction, so an instance keeps
    ''' no open connection between calls.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#Region "Constructors"
    ''' <summary>
    ''' Holds one ItemPrices row as public fields. Numeric fields start at 0 and Packname at an
    ''' empty string, and a caller sees these defaults for columns that were NULL, not selected or
    ''' not found, because the readers below assign only non-NULL values.
    ''' </summary>
    Public Class ItemPriceInfo
        Public Serial As Int32
        Public Startdatetime As Int32
        Public Enddatetime As Int32
        Public Itemcode As Int32
        Public Status As Int32
        Public Price As Decimal
        Public Fromqty As Decimal
        Public Toqty As Decimal
        Public Packname As String = ""
        Public Discount As Decimal
        Public Offertype As Int32
        Public C1 As Int32
        Public C2 As Int32
        Public Sub New()
        End Sub
    End Class

#End Region
    ''' <summary>
    ''' Cache of one row. LoadItem replaces it. The column properties read it when its Serial equals
    ''' the requested one and patch the matching field after a write. Dispose clears it. It can be
    ''' Nothing, or an empty object with Serial 0 after a load that found no row.
    ''' </summary>
    Private DataObj As ItemPriceInfo = Nothing
    ''' <summary>
    ''' Loads the row with the given Serial on its own connection. It returns Nothing when the query
    ''' or any column read fails, an object with Serial 0 and default fields when no row matches,
    ''' and otherwise the filled row. By default the result also becomes the cached row.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As ItemPriceInfo
        Dim ReturnedObj As New ItemPriceInfo
        Using Con As New SqlConnection(ConStr)
            ' The Serial is sent as a parameter. Columns are then read by the names GetColumnName
            ' gives, so a column missing from the result raises an error inside the Try, and the
            ' method returns Nothing.
            Using Comand As New SqlClient.SqlCommand("select * from [" & "ItemPrices" & "] where [" & GetColumnName(ItemPrices_DAO.EnumColumns.Serial) & "]=@Serial", Con)
                Comand.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim Reader As SqlDataReader = Comand.ExecuteReader
                    ' Only the first returned row is read. When there is none, no field is set.
                    If Reader.Read Then
                        ' Serial comes from the argument, not from the reader, and is set only
                        ' when a row was found, so Serial 0 on the result means there was no
                        ' match.
                        ReturnedObj.Serial = Serial
                        ' NULL columns are skipped and keep the ItemPriceInfo defaults. The
                        ' reader's Object value is converted to the field type implicitly, so a
                        ' value that cannot be converted throws and is handled by the Catch below.
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime))) = False Then
                            ReturnedObj.Startdatetime = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime))) = False Then
                            ReturnedObj.Enddatetime = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode))) = False Then
                            ReturnedObj.Itemcode = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Status))) = False Then
                            ReturnedObj.Status = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Status))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Price))) = False Then
                            ReturnedObj.Price = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Price))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty))) = False Then
                            ReturnedObj.Fromqty = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Toqty))) = False Then
                            ReturnedObj.Toqty = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Toqty))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Packname))) = False Then
                            ReturnedObj.Packname = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Packname))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Discount))) = False Then
                            ReturnedObj.Discount = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Discount))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Offertype))) = False Then
                            ReturnedObj.Offertype = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.Offertype))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.C1))) = False Then
                            ReturnedObj.C1 = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.C1))
                        End If
                        If IsDBNull(Reader(GetColumnName(ItemPrices_DAO.EnumColumns.C2))) = False Then
                            ReturnedObj.C2 = Reader(GetColumnName(ItemPrices_DAO.EnumColumns.C2))
                        End If
                    End If
                    Reader.Close()
                    Reader = Nothing
                    Con.Close()
                Catch ex As Exception
                    ' Any failure is logged and becomes a Nothing result. When UpdateInternalObj
                    ' is True, that Nothing is still stored in the cache below.
                    LogError(ex, " :: ItemPrices.LoadItem")
                    ReturnedObj = Nothing
                End Try
            End Using
        End Using
        ' The cache takes whatever was returned, even Nothing or an empty object, so a failed or
        ' missing load drops the row cached before. Pass False to keep the old cache.
        If UpdateInternalObj = True Then
            DataObj = ReturnedObj
        End If
        Return ReturnedObj
    End Function
    ''' <summary>
    ''' Inserts a row when Serial is 0 and otherwise overwrites every column of the row with that
    ''' Serial. It uses the caller's transaction and connection when one is given. The SaveResult
    ''' carries the saved Serial, which is the new identity on insert, with Success; on failure it
    ''' carries 0 with SavedBefore or Error_. Errors are logged and never thrown, so a caller inside
    ''' a transaction must check the result before committing.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Startdatetime As Int32, ByVal Enddatetime As Int32, ByVal Itemcode As Int32, ByVal Status As Int32, ByVal Price As Decimal, ByVal Fromqty As Decimal, ByVal Toqty As Decimal, ByVal Packname As String, ByVal Discount As Decimal, ByVal Offertype As Int32, ByVal C1 As Int32, ByVal C2 As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim ReturnedResult As New SaveResult
        Dim Con As SqlConnection = Nothing
        Dim UseExistingConAndTrans As Boolean = False
        ' Without a transaction a new connection is made and owned here. With one, the
        ' transaction's connection is used and must already be open; this method never opens,
        ' closes or disposes it.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            UseExistingConAndTrans = True
        End If
        Dim Qrystr As New StringBuilder
        ' Serial 0 selects the insert. The insert ends with set @newcode=@@identity, so the
        ' identity it produces comes back through the output parameter added below.
        If Serial = 0 Then
            'Insert
            Qrystr.Append("Insert Into ItemPrices (" _
                         & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Status) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Price) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Toqty) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Packname) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Discount) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.Offertype) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.C1) & "]" _
                         & ",[" & GetColumnName(ItemPrices_DAO.EnumColumns.C2) & "]" _
                         & ") Values (@Startdatetime,@Enddatetime,@Itemcode,@Status,@Price,@Fromqty,@Toqty,@Packname,@Discount,@Offertype,@C1,@C2) set @newcode=@@identity")

        Else
            'Update
            Qrystr.Append("UPDATE ItemPrices SET " _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime) & "]= @Startdatetime," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime) & "]= @Enddatetime," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode) & "]= @Itemcode," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Status) & "]= @Status," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Price) & "]= @Price," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty) & "]= @Fromqty," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Toqty) & "]= @Toqty," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Packname) & "]= @Packname," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Discount) & "]= @Discount," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.Offertype) & "]= @Offertype," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.C1) & "]= @C1," _
            & "[" & GetColumnName(ItemPrices_DAO.EnumColumns.C2) & "]= @C2" _
            & " where Serial=@Serial")
        End If
        Using Comand As New SqlClient.SqlCommand(Qrystr.ToString, Con)
            Qrystr = Nothing
            Comand.CommandType = CommandType.Text
            With Comand.Parameters
                ' Both statements get the same parameter set, so the insert also carries @Serial
                ' and the update carries @newcode, neither of which appears in their text. Each
                ' name is "@" plus the column name, for example "@Price", and must match the
                ' placeholder written into the text above.
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime), Startdatetime)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime), Enddatetime)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Price), Price)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty), Fromqty)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Toqty), Toqty)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Packname), Packname)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Discount), Discount)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.Offertype), Offertype)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.C1), C1)
                .AddWithValue("@" & GetColumnName(ItemPrices_DAO.EnumColumns.C2), C2)
                ' Output parameter that is read only after an insert. On an update it stays
                ' unassigned.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If UseExistingConAndTrans = True Then
                Comand.Transaction = DBTrans
            End If
            Try
                ' Only a connection created here is opened and closed. A shared connection stays
                ' as the caller left it.
                If UseExistingConAndTrans = False Then Con.Open() 'Open Con
                Comand.ExecuteNonQuery()
                ' After an insert the output value replaces the 0 argument, so a new row with
                ' identity 57 is reported as Finish(57, Success). After an update the passed
                ' Serial is returned even when no row had it, because the affected row count is
                ' not read.
                If Serial = 0 Then
                    Serial = Comand.Parameters("@newcode").Value
                End If
                If UseExistingConAndTrans = False Then Con.Close() 'Close Con
                ReturnedResult.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::ItemPrices.SaveData")
                ' SQL error number 2601 is reported as SavedBefore. Any other SQL error, and any
                ' non-SQL exception below, is reported as Error_. The returned serial is 0 in
                ' every failure case.
                If ex.Number = 2601 Then
                    ReturnedResult.Finish(0, Result.SavedBefore, "")
                Else
                    ReturnedResult.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ItemPrices.SaveData")
                ReturnedResult.Finish(0, Result.Error_, "")
            Finally
                ' The connection owned here is disposed on success and on failure alike. A shared
                ' connection is left to the owner of its transaction.
                If UseExistingConAndTrans = False Then Con.Dispose() 'Close Con
            End Try
        End Using
        Return ReturnedResult
    End Function
#Region "Delete Functions"
    ''' <summary>
    ''' Outcome of DeleteItem. Error_ is returned only when no transaction was passed; inside a
    ''' transaction a failure is thrown instead.
    ''' </summary>
    Enum EnumDeleteItemPrice
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' Deletes the row with the given Serial. It reports Success whenever the statement runs,
    ''' including when no row had that Serial, because the affected count is not checked.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteItemPrice
        Dim result As EnumDeleteItemPrice
        Dim Con As SqlConnection = Nothing
        Dim ExistingConAndTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            ExistingConAndTrans = True
        End If
        ' The command is disposed by the Using. The connection is handled separately in the
        ' Finally, because it may belong to the caller.
        Using Comand As New SqlCommand("DELETE FROM ItemPrices WHERE Serial=@Serial", Con)
            Comand.CommandType = CommandType.Text
            With Comand.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' With a shared transaction the command is enlisted in it, which SqlClient
                ' requires for a command on a connection that has a pending local transaction.
                ' Otherwise the connection owned here is opened.
                If ExistingConAndTrans = True Then
                    Comand.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Comand.ExecuteNonQuery()
                If ExistingConAndTrans = False Then
                    Con.Close()
                End If
                result = EnumDeleteItemPrice.Success
            Catch ex As Exception
                LogError(ex, " ::ItemPrices.DeleteItem")
                ' In a shared transaction the failure is thrown as a bare Exception so that the
                ' owner's Catch runs and rolls back. The original error survives only in the log.
                ' Without a transaction it is returned as Error_.
                If ExistingConAndTrans = True Then
                    Throw New Exception
                End If
                result = EnumDeleteItemPrice.Error_
            Finally
                If ExistingConAndTrans = False Then
                    Con.Dispose() ' Close dbCon
                End If
            End Try
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Deletes every Serial in the list as one unit. Without a transaction it opens a connection,
    ''' starts a transaction, deletes and commits, rolling back and returning False if any delete
    ''' fails. With a caller's transaction it only runs the deletes inside it and throws on failure,
    ''' leaving commit or rollback to the caller. An empty list deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim ExistingConAndTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection()
            ExistingConAndTrans = True
        End If
        Try
            If ExistingConAndTrans = False Then
                Con.Open()
                ' DBTrans is ByRef, so the transaction created here is held in the caller's variable
                ' during the call. It is set back to Nothing once committed or rolled back.
                DBTrans = Con.BeginTransaction
            End If
            ' DeleteItem always receives a transaction here, so a failed delete arrives as an
            ' exception and jumps to the Catch. The check also throws if a value other than
            ' Success comes back.
            For Each itemserial In Serials
                If DeleteItem(itemserial, DBTrans) <> EnumDeleteItemPrice.Success Then
                    Throw New Exception
                End If
            Next
            ' The commit happens only for a transaction started here, and only after every delete
            ' succeeded.
            If ExistingConAndTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If
            result = True
        Catch ex As Exception
            LogError(ex, " ::ItemPrices.DeleteSomeItems")
            result = False
            ' A failure inside the caller's transaction is rethrown as a new bare Exception for
            ' the owner to roll back.
            If ExistingConAndTrans = True Then
                Throw New Exception
            Else
                ' Rollback restores the rows deleted before the failure. For Serials {4, 9, 12}
                ' with 12 failing, rows 4 and 9 come back. DBTrans can still be Nothing when Open
                ' or BeginTransaction failed, hence the check.
                If IsNothing(DBTrans) = False Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                ' On the failure path Dispose closes the connection owned here. On success it was
                ' already closed above.
                Con.Dispose()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' Deletes all rows that match Filters. It selects their Serials with GetDataTable, through the
    ''' same transaction when one is given, then hands the list to the overload that takes Serials.
    ''' Filters Nothing matches every row with a nonzero Serial.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim cols As New List(Of EnumColumns)
        cols.Add(ItemPrices_DAO.EnumColumns.Serial)

        Dim DelSerials As New List(Of Integer)
        ' Only Serial is selected, with no paging or TOP, so every matching serial comes back.
        ' GetDataTable takes DBTrans by reference but does not assign it.
        Dim Ds As DataSet = GetDataTable(cols, Filters, , , , , , DBTrans)
        ' A DataSet with no tables means the select failed outside a transaction; GetDataTable has
        ' already logged it. Inside a transaction it would have thrown instead. No matching rows
        ' gives an empty list, which the overload treats as success.
        If Ds.Tables.Count = 0 Then Return False
        For Each row As DataRow In Ds.Tables(0).Rows
            DelSerials.Add(row(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)))
        Next
        If DeleteSomeItems(DelSerials, DBTrans) = True Then
            result = True
        End If
        Return result
    End Function
#End Region
#Region "Select Functions"

    ''' <summary>
    ''' Builds and runs one SELECT on ItemPrices and returns the results in a DataSet whose tables
    ''' are renamed d0, d1 and so on. Without paging, d0 holds the rows. With RowNumber enabled the
    ''' rows are numbered: d0 holds the requested page and d1 a single RowsCount value for all
    ''' matching rows. On failure outside a transaction it logs and returns the DataSet as filled so
    ''' far, possibly with no tables. Inside a transaction it throws.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                                 Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, _
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                 Optional ByVal RandomResults As Boolean = False, _
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                                 Optional ByRef DBTrans As SqlTransaction = Nothing _
                                 ) As DataSet
        Dim cmdText As New System.Text.StringBuilder
        Dim PList As New List(Of SqlClient.SqlParameter)
        Dim MoreThanOneTable As Boolean = False
        ' Paging is on only when RowNumber is given and enabled. It switches the query to a CTE
        ' named tbl, followed by a second statement that counts the rows.
        If IsNothing(RowNumber) = False Then
            If RowNumber.Enable = True Then
                MoreThanOneTable = True
            End If
        End If
        With cmdText
            If MoreThanOneTable = True Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Outside paging, TOP limits the single result. In paging mode it is applied
                ' later, to the outer select of the page.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' A comma follows every selected column. In paging mode the ROW_NUMBER expression
            ' comes after it; otherwise the last comma is removed further down.
            For Each col In Cols
                .Append(GetColumnName(col)).Append(",")
            Next
            If MoreThanOneTable = True Then
                ' ROW_NUMBER is ordered by the sort columns when there are any. GetSortQuery
                ' returns text that starts with " order by ", which is cut off here, so "[Price]
                ' desc,[Itemcode]" goes straight into the OVER clause. RandomResults adds newid()
                ' to that ordering only when sort columns exist.
                .Append("Row_number() over ( order by ")
                Dim Sorted As Boolean = True
                If IsNothing(SortColumns) = False Then
                    If SortColumns.Count > 0 Then
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        Sorted = False
                    End If
                Else
                    Sorted = False
                End If
                ' ROW_NUMBER() needs an ORDER BY, so without sort columns the rows are numbered by
                ' serial. EnumColumns contains Serial, so this loop finds it and the Cols(0)
                ' fallback is reached only when a group by leaves serial out.
                If Sorted = False Then
                    Dim x As String() = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To x.Length - 1
                        If x(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            Sorted = True
                            Exit For
                        End If
                    Next
                    If Sorted = False Then
                        ' When a group by leaves Serial out, rows are numbered by the first
                        ' selected column, so Cols must then hold at least one entry.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The row number is exposed as the column RowNumber, which the outer select
                ' filters and sorts by.
                .Append(") as 'RowNumber'")
            Else
                ' Without paging, the comma after the last column is dropped.
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 is always the first condition, so the text from Getfilters can begin with
            ' its own "and" or "or". It also leaves out any row whose Serial is 0.
            .Append(" From [ItemPrices] where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
            ' Group by columns are listed with commas and the last comma is removed. Each selected
            ' column must be grouped or aggregated for the query to run.
            If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col In GroupBy
                    .Append(GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If MoreThanOneTable = False Then
                ' Without paging, the filters are followed by an ORDER BY, by "order by newid()"
                ' for random results, or by nothing.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' In paging mode the CTE is closed and the outer select begins. x copies the whole
                ' text so far, which holds the CTE and ends with "select ", so it can be reused
                ' for the count statement.
                .Append(")")
                .Append("select ")
                Dim x As String = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                ' The outer select keeps rows whose number lies in the range and sorts them by it.
                ' For Cols {Serial, Price}, sorted by Price, rows 11 to 20, the first statement
                ' reads: with tbl as (select Serial,Price,Row_number() over ( order by [Price]) as
                ' 'RowNumber' From [ItemPrices] where Serial<>0 )select  * from tbl where
                ' RowNumber between 11 and 20 order by RowNumber
                If RowNumber.Enable = True Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement repeats the CTE and ends with "select  count(*) as RowsCount
                ' from tbl". It ignores the page range and TOP, so it gives the total number of
                ' matching rows, or of groups when grouped, as table d1.
                .Append(";").Append(x).Append(" count(*) as RowsCount from tbl")
                x = Nothing
            End If
        End With
        Dim DS As New DataSet("D")
        Dim Con As SqlConnection = Nothing
        ' With a transaction, its connection is used. Otherwise a new connection is made.
        ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, so no
        ' explicit Open is needed, and a shared connection that is already open stays open.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If
        Using Comand As New SqlClient.SqlCommand(cmdText.ToString, Con)
            cmdText = Nothing
            ' The parameters Getfilters created are moved into the command's collection, since a
            ' SqlParameter can belong to only one collection at a time.
            If PList.Count > 0 Then
                For Each Prm In PList
                    Comand.Parameters.Add(Prm)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If IsNothing(DBTrans) = False Then
                Comand.Transaction = DBTrans
            End If
            Using da As New SqlDataAdapter(Comand)
                Try
                    da.Fill(DS)
                    ' Fill names its tables Table, Table1 and so on. They are renamed d0 and d1 so
                    ' callers can find the page and the count by name.
                    For I As Int32 = 0 To DS.Tables.Count - 1
                        DS.Tables(I).TableName = "d" & I
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ItemPrices.GetDataTable")
                    ' Inside a transaction the error is rethrown with its full text so that the
                    ' owner rolls back. Outside one the caller gets an incomplete DataSet and no
                    ' exception.
                    If IsNothing(DBTrans) = False Then
                        Throw New Exception(ex.ToString())  ' throw error for rollback
                    End If
                End Try
            End Using
        End Using
        Return DS
    End Function

    ''' <summary>
    ''' Writes a DataTable's pending changes back to ItemPrices in one transaction. Added rows are
    ''' inserted and receive their new Serial, Modified rows are updated by PrimaryColumn, and
    ''' Deleted rows are removed through DeleteItem; rows in any other state are skipped. Only the
    ''' listed Columns are written, read from each row by column name. It returns True after the
    ''' commit. On failure it rolls back its own transaction and returns False, or throws when the
    ''' transaction is the caller's.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Sucess As Boolean
        Dim InsertCmdText As New StringBuilder("Insert Into ItemPrices (")
        Dim UpdateCmdText As New StringBuilder("Update ItemPrices set ")
        Dim ValuesStr As New StringBuilder
        ' Both statements are built once from Columns. For Columns {Price, Itemcode} and
        ' PrimaryColumn Serial they read "Insert Into ItemPrices ([Price],[Itemcode]) values
        ' (@Price,@Itemcode); set @newcode=@@identity" and "Update ItemPrices set
        ' Price=@Price,Itemcode=@Itemcode where Serial=@Serial".
        For Each col In Columns
            InsertCmdText.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            If ValuesStr.Length <> 0 Then
                ValuesStr.Append(",")
            End If
            ValuesStr.Append("@").Append(GetColumnName(col))
            UpdateCmdText.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next
        InsertCmdText.Remove(InsertCmdText.Length - 1, 1)
        InsertCmdText.Append(") values (").Append(ValuesStr.ToString).Append("); set @newcode=@@identity")
        ValuesStr = Nothing
        UpdateCmdText.Remove(UpdateCmdText.Length - 1, 1)
        UpdateCmdText.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim Con As SqlConnection = Nothing
        Dim ExistingConAndTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            ExistingConAndTrans = True
        End If
        Using Comand As New SqlCommand("", Con)
            Try
                If ExistingConAndTrans = False Then
                    Con.Open()
                    ' DBTrans is ByRef, so the caller's variable holds the transaction created here
                    ' during the call. It is set back to Nothing once committed or rolled back.
                    DBTrans = Con.BeginTransaction()
                End If
                ' Every command, including the DeleteItem calls below, runs in this one
                ' transaction, so a single failed row undoes all rows written before it.
                Comand.Transaction = DBTrans
                ' Rows are processed in table order. One command object is reused: its text is
                ' switched and its parameters are rebuilt for each row.
                For Each row As DataRow In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then
                                Comand.CommandText = InsertCmdText.ToString
                            Else
                                Comand.CommandText = UpdateCmdText.ToString
                            End If
                            With Comand.Parameters
                                ' Parameters are cleared first; otherwise the previous row's
                                ' values and @newcode would remain.
                                .Clear()
                                For Each col In Columns
                                    .AddWithValue("@" & GetColumnName(col), row(GetColumnName(col)))
                                Next
                                If row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' For an update, the key value is added as its own parameter
                                    ' after the column values.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Comand.ExecuteNonQuery()
                            If row.RowState = DataRowState.Added Then
                                ' The identity is written into the row's Serial column, so the
                                ' caller's table then holds the new key. The row's state itself is
                                ' not changed here.
                                row(GetColumnName(EnumColumns.Serial)) = Comand.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A Deleted row's current values can no longer be read, so its Serial
                            ' comes from the Original version. DeleteItem throws on failure
                            ' because it is given a transaction, so a failure reaches the Catch
                            ' below.
                            DeleteItem(row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If ExistingConAndTrans = False Then
                    ' Only a transaction started here is committed. Its connection is then closed.
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                Sucess = True
            Catch ex As Exception
                LogError(ex, " ::ItemPrices.UpdateDataTable")
                Sucess = False
                ' A caller's transaction gets a bare rethrow so the caller can roll back. A
                ' transaction owned here is rolled back, undoing every row written so far, and the
                ' method returns False.
                If ExistingConAndTrans = True Then
                    Throw New Exception
                Else
                    If IsNothing(DBTrans) = False Then
                        DBTrans.Rollback()
                        DBTrans = Nothing
                    End If
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Sucess
    End Function
    ''' <summary>
    ''' Pairs a column with the value UpdateData should set it to.
    ''' </summary>
    Public Class ColumnsData
        Public Column As EnumColumns
        Public Value As Object
        Public Sub New()
        End Sub
        Public Sub New(ByVal Column_ As EnumColumns, ByVal Value_ As Object)
            Column = Column_
            Value = Value_
        End Sub
    End Class
    ''' <summary>
    ''' Sets the given columns to fixed values on every row that matches Filters, in one UPDATE
    ''' statement. Filters Nothing or empty updates every row with a nonzero Serial. It returns True
    ''' when the statement ran, whatever number of rows changed, and False on any error. The error
    ''' is logged and not rethrown, even inside a caller's transaction.
    ''' </summary>
    Public Function UpdateData(ByVal Columns As List(Of ColumnsData), ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim isok As Boolean
        Dim cmdText As New StringBuilder("Update ItemPrices set ")
        Dim PList As New List(Of SqlClient.SqlParameter)
        With cmdText
            For Each col In Columns
                ' Value parameters are named after the column plus "Value", such as @StatusValue.
                ' This keeps them apart from filter parameters, which Getfilters names after the
                ' bare column (@Packname, @Packname1 and so on). With Columns {Status to 0} and
                ' one Txt filter on Packname joined by And_, the text becomes "Update ItemPrices
                ' set Status=@StatusValue where Serial<>0  and Packname", then the GetOperation
                ' text, then "@Packname".
                .Append(GetColumnName(col.Column)).Append("=@").Append(GetColumnName(col.Column)).Append("Value,")
            Next
            .Remove(cmdText.Length - 1, 1)
            .Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
        End With
        Dim Con As SqlConnection = Nothing
        Dim ExistingConAndTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            ExistingConAndTrans = True
        End If
        Using Comand As New SqlClient.SqlCommand(cmdText.ToString, Con)
            cmdText = Nothing
            ' The filter parameters go in first, and the value parameters are added after them, in
            ' the loop below.
            If PList.Count > 0 Then
                For Each Prm In PList
                    Comand.Parameters.Add(Prm)
                Next
                PList.Clear()
            End If
            PList = Nothing
            For Each col In Columns
                Comand.Parameters.AddWithValue("@" & GetColumnName(col.Column) & "Value", col.Value)
            Next
            ' Only a shared transaction is attached. A connection owned here is opened and closed
            ' around the single statement.
            If ExistingConAndTrans = True Then
                Comand.Transaction = DBTrans
            End If
            Try
                If ExistingConAndTrans = False Then
                    Con.Open()
                End If
                Comand.ExecuteNonQuery()
                If ExistingConAndTrans = False Then
                    Con.Close()
                End If
                isok = True
            Catch ex As Exception
                LogError(ex, " ::ItemPrices.UpdateData")
                isok = False
            Finally
                If ExistingConAndTrans = False Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return isok
    End Function
    ''' <summary>
    ''' Runs GetDataTable without a transaction and without random order, and turns each row of its
    ''' first table into an ItemPriceInfo. Only the fields for the requested Cols are filled; the
    ''' rest keep their defaults. With paging, the first table is the page and the RowsCount table
    ''' is not read. Any error, including a DataSet with no tables, is logged and yields Nothing
    ''' rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ItemPriceInfo)
        Dim ListOfObj As New List(Of ItemPriceInfo)
        Try
            For Each row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ReadObj As New ItemPriceInfo
                ' Values are read from the row by column name, and NULLs are skipped. A column
                ' without a Case here is left alone.
                For Each col In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Serial = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Startdatetime
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Startdatetime = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Enddatetime
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Enddatetime = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Itemcode
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Itemcode = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Status
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Status = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Price
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Price = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Fromqty
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Fromqty = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Toqty
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Toqty = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Packname
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Packname = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Discount
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Discount = row(GetColumnName(col))
                            End If
                        Case EnumColumns.Offertype
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.Offertype = row(GetColumnName(col))
                            End If
                        Case EnumColumns.C1
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.C1 = row(GetColumnName(col))
                            End If
                        Case EnumColumns.C2
                            If IsDBNull(row(GetColumnName(col))) = False Then
                                ReadObj.C2 = row(GetColumnName(col))
                            End If
                    End Select
                Next
                ListOfObj.Add(ReadObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: ItemPrices.GetListDataObj")
            ListOfObj = Nothing
        End Try
        Return ListOfObj
    End Function
#End Region
    ''' <summary>
    ''' Builds an ItemPriceInfo from the arguments without touching the database or the cached row.
    ''' It takes the same values in the same order as SaveData.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Int32, ByVal Startdatetime As Int32, ByVal Enddatetime As Int32, ByVal Itemcode As Int32, ByVal Status As Int32, ByVal Price As Decimal, ByVal Fromqty As Decimal, ByVal Toqty As Decimal, ByVal Packname As String, ByVal Discount As Decimal, ByVal Offertype As Int32, ByVal C1 As Int32, ByVal C2 As Int32) As ItemPriceInfo
        Dim ReturnedObj As New ItemPriceInfo
        With ReturnedObj
            .Serial = Serial
            .Startdatetime = Startdatetime
            .Enddatetime = Enddatetime
            .Itemcode = Itemcode
            .Status = Status
            .Price = Price
            .Fromqty = Fromqty
            .Toqty = Toqty
            .Packname = Packname
            .Discount = Discount
            .Offertype = Offertype
            .C1 = C1
            .C2 = C2
        End With
        Return ReturnedObj
    End Function

    ''' <summary>
    ''' As the Default property, it is what dao(Serial) reads and writes. The setter writes this
    ''' column for one row, on its own connection or in the given transaction, and then patches the
    ''' cache as described below.
    ''' </summary>
    Default Public Property Startdatetime(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            ' When DataObj holds this Serial, the get returns the cached row's value. Otherwise the
            ' row is loaded, and that load also fills the cache. If no row has that Serial, the
            ' loaded object holds defaults and the get returns 0.
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Startdatetime
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Startdatetime
            End If
        End Get
        Set(ByVal value As Int32)
            ' With UpdateDB False no statement is run, so only the cache changes, and only when it
            ' holds this Serial.
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Startdatetime)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                ' The Serial is written into the text as a number, as in "where Serial=42". The
                ' new value goes in as a parameter named after the column.
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        ' A Serial with no row updates nothing and raises no error.
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a shared transaction the error is rethrown, carried by a new
                        ' exception, so the owner rolls back, and it is not logged on this path.
                        ' With an own connection it is logged and rethrown.
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Startdatetime")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            ' The cache is updated only after a successful write or when UpdateDB is False, and
            ' only when it holds this Serial. Otherwise it is left as it is, and the next get
            ' loads the row.
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Startdatetime = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Reads and writes Enddatetime for one Serial in the same way as Startdatetime. The get
    ''' returns the cached value when DataObj holds that Serial, or else loads the row, which also
    ''' refills the cache; the set updates that one row and then the cache.
    ''' </summary>
    Public Property Enddatetime(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Enddatetime
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Enddatetime
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Enddatetime)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            ' Errors in a shared transaction are wrapped and rethrown without
                            ' logging. Errors on an own connection are logged and rethrown
                            ' unchanged. In both cases the cache update below is skipped.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Enddatetime")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Enddatetime = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for Itemcode. Getting a Serial that is not cached triggers a full
    ''' LoadItem, which replaces the cached row.
    ''' </summary>
    Public Property Itemcode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Itemcode)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                ' As in the other setters, the row is chosen by the Serial written into the text,
                ' and the value is passed as a parameter.
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Itemcode")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Itemcode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for Status. A row whose Status is NULL reads as 0, the
    ''' ItemPriceInfo default.
    ''' </summary>
    Public Property Status(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Status)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Status")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Status = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the Decimal Price. AddWithValue infers a decimal parameter
    ''' from the Decimal value.
    ''' </summary>
    Public Property Price(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Price
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Price
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Price)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Price")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Price = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the Decimal Fromqty.
    ''' </summary>
    Public Property Fromqty(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Fromqty
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Fromqty
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Fromqty)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Fromqty")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Fromqty = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the Decimal Toqty.
    ''' </summary>
    Public Property Toqty(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Toqty
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Toqty
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Toqty)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Toqty")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Toqty = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for Packname, the only String column. A NULL value in the
    ''' database reads as an empty string, the ItemPriceInfo default.
    ''' </summary>
    Public Property Packname(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packname
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Packname
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Packname)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Packname")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Packname = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the Decimal Discount.
    ''' </summary>
    Public Property Discount(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Discount
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Discount
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Discount)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Discount")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Discount = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for Offertype.
    ''' </summary>
    Public Property Offertype(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.Offertype
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).Offertype
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.Offertype)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.Offertype")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Offertype = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the column that EnumColumns.C1 names.
    ''' </summary>
    Public Property C1(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.C1
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).C1
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.C1)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.C1")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.C1 = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same read and write scheme for the column that EnumColumns.C2 names.
    ''' </summary>
    Public Property C2(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32
        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                Return DataObj.C2
            Else
                Return Me.CheckLoaded(LoadItem(Serial), Serial).C2
            End If
        End Get
        Set(ByVal value As Int32)
            If UpdateDB = True Then
                Dim StrQry As New StringBuilder("Update ItemPrices set ")
                Dim ColumnName As String = GetColumnName(ItemPrices_DAO.EnumColumns.C2)
                StrQry.Append("[").Append(ColumnName).Append("]=@").Append(ColumnName)
                StrQry.Append(" where ").Append(GetColumnName(ItemPrices_DAO.EnumColumns.Serial)).Append("=").Append(Serial)
                Dim DBCon As SqlClient.SqlConnection = Nothing
                Dim ExistingConAndTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    DBCon = New SqlClient.SqlConnection(Me.ConStr)
                Else
                    DBCon = DBTrans.Connection
                    ExistingConAndTrans = True
                End If
                Using Cmd As New SqlClient.SqlCommand(StrQry.ToString, DBCon)
                    StrQry = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColumnName, value)
                    Try
                        If ExistingConAndTrans = True Then
                            Cmd.Transaction = DBTrans
                        Else
                            DBCon.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If ExistingConAndTrans = False Then
                            DBCon.Close()
                        End If
                    Catch ex As Exception
                        If ExistingConAndTrans = True Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ItemPrices.C2")
                            Throw
                        End If
                    Finally
                        If ExistingConAndTrans = False Then
                            DBCon.Dispose()
                        End If
                    End Try
                End Using

            End If
            If UpdateInternalObj = True Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.C2 = value
                End If
            End If
        End Set
    End Property

#Region "Helper Functions"

    ''' <summary>
    ''' Column identifiers used throughout the class, which GetColumnName turns into table column
    ''' names. NoColumnName has no table column and lets Getfilters write a criterion without a
    ''' column name.
    ''' </summary>
    Public Enum EnumColumns
        Serial = 0
        Startdatetime = 1
        Enddatetime = 2
        Itemcode = 3
        Status = 4
        Price = 5
        Fromqty = 6
        Toqty = 7
        Packname = 8
        Discount = 9
        Offertype = 10
        C1 = 11
        C2 = 12
        NoColumnName = 13
    End Enum
    ''' <summary>
    ''' One ORDER BY entry for GetSortQuery, ascending unless IsDesc is set.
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
    ''' One filter condition for Getfilters: the column, how its value is written (DataType), the
    ''' value, the operator, the connector to the text before it, an optional opening or closing
    ''' bracket, and how the words of a Contains search are joined.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' KeyValue starts as a plain Object, not Nothing, when the parameterless constructor is
        ''' used.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' By default the condition is joined with "and", has no brackets, and joins Contains words
        ''' with And.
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
    ''' Maps a column identifier to its table column name; each name is written like its enum
    ''' member.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Startdatetime : Return "Startdatetime"
            Case EnumColumns.Enddatetime : Return "Enddatetime"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Price : Return "Price"
            Case EnumColumns.Fromqty : Return "Fromqty"
            Case EnumColumns.Toqty : Return "Toqty"
            Case EnumColumns.Packname : Return "Packname"
            Case EnumColumns.Discount : Return "Discount"
            Case EnumColumns.Offertype : Return "Offertype"
            Case EnumColumns.C1 : Return "C1"
            Case EnumColumns.C2 : Return "C2"
            Case EnumColumns.NoColumnName : Return ""
            ' A value outside the enum returns its number as text, because Enum.ToString falls
            ' back to the numeric value.
            Case Else : Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' Builds the ORDER BY clause with a leading space: [{Price, desc}, {Itemcode}] gives " order
    ''' by [Price] desc,[Itemcode]". RandomResults appends newid() as the last key, or on its own
    ''' gives " order by newid() ". With no columns and no random order the result is an empty
    ''' string, so callers can always append it.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each col In SortCols
                    .Append("[").Append(GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc = True, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults = True Then
                ' A nonempty Str means an ORDER BY clause already exists, so newid() is added as a
                ' further key instead of a second clause.
                If Str.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return Str.ToString
    End Function
    ''' <summary>
    ''' Turns Filters into a condition string that follows "Serial&lt;&gt;0" and adds a SqlParameter
    ''' to PList for each value that is not Int or a list. Filters Nothing gives an empty string.
    ''' Int and list values are written into the SQL text.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Str As New StringBuilder
        If IsNothing(Filters) = False Then
            'Add parameters
            Dim ParamsNames As New List(Of String)
            Dim PName As String = "               'Column name to be filtered"
            With Str
                Dim DrawCriteria As Boolean = True
                ' Criteria are written in list order, each one directly after the previous text.
                For Each Contraint In Filters
                    DrawCriteria = True
                    ' A RangeValues criterion whose range is not enabled is skipped entirely,
                    ' including its connector and any bracket it carries.
                    If Contraint.DataType = EnumDataType.RangeValues Then
                        If IsNothing(Contraint.KeyValue) = False Then
                            DrawCriteria = CType(Contraint.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If DrawCriteria = True Then
                        ' The connector is written first. Empty_ writes none.
                        Select Case Contraint.ConditionType
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Contraint.Position
                            Case EnumConditionPosition.OpenBracket : .Append("(")
                        End Select
                        ' For Contains, the operator text from GetOperation and an opening
                        ' parenthesis are written before the column, so the column and the search
                        ' value become its two arguments. Other operators are written after the
                        ' column.
                        Select Case Contraint.Operation
                            Case EnumOperation.Contains : .Append(GetOperation(Contraint.Operation)).Append("(")
                        End Select
                        Select Case Contraint.ColName
                            Case EnumColumns.NoColumnName
                                ' Not Column to be drawn
                            Case Else
                                .Append(GetColumnName(Contraint.ColName))
                        End Select
                        Select Case Contraint.Operation
                            Case EnumOperation.Contains : .Append(", ")
                            Case EnumOperation.NO_Operation ' No Operation
                            Case Else : .Append(GetOperation(Contraint.Operation))
                        End Select

                        Select Case Contraint.DataType
                            Case EnumDataType.Txt
                                PName = GetSqlParameterName(ParamsNames, GetColumnName(Contraint.ColName))
                                Select Case Contraint.Operation
                                    ' Txt values are always sent as parameters. For Contains, the
                                    ' text is first rewritten into a search expression by
                                    ' GetSearchQuery.
                                    Case EnumOperation.Contains : PList.Add(New SqlClient.SqlParameter("@" & PName, GetSearchQuery(Contraint.KeyValue.ToString, Contraint.ContainsType)))
                                    Case Else : PList.Add(New SqlClient.SqlParameter("@" & PName, Contraint.KeyValue.ToString))
                                End Select
                                .Append("@").Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' A ListOfInteger value is written into the SQL text by
                                ' GetSerialsStrFromList instead of being sent as a parameter.
                                .Append(GetSerialsStrFromList(Contraint.KeyValue))
                            Case EnumDataType.Int
                                ' Int values go straight into the text through CInt. A DBNull
                                ' value writes the word null.
                                If IsDBNull(Contraint.KeyValue) = True Then
                                    .Append("null")
                                Else
                                    .Append(CInt(Contraint.KeyValue))
                                End If
                            Case EnumDataType.RangeValues
                                ' Writes "From And To" after the operation text, one parameter per
                                ' bound, named as the Txt ones are: "@Price And @Price1".
                                If DrawCriteria = True Then 'Draw criteria if only it is enabled (have a value giving from the user)
                                    With CType(Contraint.KeyValue, RangeInfo)
                                        PName = GetSqlParameterName(ParamsNames, GetColumnName(Contraint.ColName))
                                        PList.Add(New SqlClient.SqlParameter("@" & PName, .FromValue))
                                        Str.Append("@").Append(PName).Append(" And ")
                                        PName = GetSqlParameterName(ParamsNames, GetColumnName(Contraint.ColName))
                                        PList.Add(New SqlClient.SqlParameter("@" & PName, .ToValue))
                                        Str.Append("@").Append(PName)
                                    End With
                                End If
                            ' No_DATA writes no value, leaving only the column and operator text.
                            Case EnumDataType.No_DATA
                                ' NO DATA CRITERIA
                            Case Else
                                ' Any other data type is sent as a parameter that holds KeyValue
                                ' unchanged.
                                PName = GetSqlParameterName(ParamsNames, GetColumnName(Contraint.ColName))
                                PList.Add(New SqlClient.SqlParameter("@" & PName, Contraint.KeyValue))
                                .Append("@").Append(PName)
                        End Select
                        ' Closes the Contains call opened above, then writes any closing bracket
                        ' the criterion carries.
                        Select Case Contraint.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Contraint.Position
                            Case EnumConditionPosition.CloseBracket : .Append(")")
                        End Select
                    End If
                Next
            End With
            ParamsNames = Nothing
        End If
        Return Str.ToString
    End Function
    ''' <summary>
    ''' Returns a parameter name not yet in ParamsNames and records it there. A name already taken
    ''' gets "1" appended until the result is unused. With Price and Price1 taken, a third request
    ''' for Price checks Price, then Price1, and returns Price11.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String
        Dim NewParamName As String = ColName
        If ParamsNames.Contains(ColName) = True Then
            NewParamName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If
        Return NewParamName
    End Function
    ''' <summary>
    ''' Turns free text into a search expression for Contains. Words split on spaces are joined by
    ''' And or Or, following ContainsType, or with nothing for Empty_. Words inside a double-quoted
    ''' phrase are joined by near. For: red "big box" car, with And_, it returns: red And "big near
    ''' box" And car.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Output As New StringBuilder
        Dim x() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim I As Int32 = 0
        Dim ExactStr As Boolean = False
        With Output
            Do While I < x.Length
                If I <> 0 Then
                    If ExactStr = True Then
                        ' Inside a phrase, no near is written when the previous or the current
                        ' token is a lone quote mark, so: " big box ", gives: "big near box".
                        If x(I - 1) <> """" And x(I) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A word holding an odd number of quotes toggles phrase mode, whether it opens or
                ' closes the phrase.
                If (x(I).Length - x(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If ExactStr = True Then
                        ExactStr = False
                    Else
                        ExactStr = True
                    End If
                End If
                Output.Append(x(I))
                I += 1
            Loop
        End With

        Return Output.ToString
    End Function
    ''' <summary>
    ''' Removes common English words and every single letter and digit listed in the pattern,
    ''' ignoring case, then collapses runs of whitespace and trims. For "The red box is big" it
    ''' returns "red box big".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        'http://en.wikipedia.org/wiki/Wikipedia:Stop_words
        Dim Str As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match may take one whitespace character on either side and is replaced by one
        ' space, so the words around it stay separated.
        Dim noiseless As String = System.Text.RegularExpressions.Regex.Replace(s, Str, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' replace all groups of spaces by a single space
        noiseless = System.Text.RegularExpressions.Regex.Replace(noiseless, "\s+", " ")
        ' Trim removes the space left where a word at the start or end was removed.
        Return noiseless.Trim
    End Function

#End Region
#Region "IDisposable Support"
    Private disposedValue As Boolean = False ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Releases only the cached row; the disposing argument does not change what is done. Later
        ' calls find the flag set and do nothing more.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Tells the runtime not to run a finalizer for this object once Dispose has been called.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

    ''' <summary>
    ''' Returns a display name for an offer status in the current Lang, Arabic or English. A status
    ''' without a Case here, or a Lang other than those two, falls through to the shared
    ''' not-specified keyword.
    ''' </summary>
    Public Shared Function GetItemPriceOfferStatusName(ByVal StatusName_ As SystemEnums.EnumItemPriceStatus) As String
        Select Case StatusName_
            Case SystemEnums.EnumItemPriceStatus.Active
                Select Case Lang
                    Case EnumLang.Arabic : Return "عرض مستمر"
                    Case EnumLang.English : Return "Running Offer"
                End Select
            Case SystemEnums.EnumItemPriceStatus.LimitedTime
                Select Case Lang
                    Case EnumLang.Arabic : Return "عرض لفترة محدودة"
                    Case EnumLang.English : Return "Limited Time Offer"
                End Select
            Case SystemEnums.EnumItemPriceStatus.NotActive
                Select Case Lang
                    Case EnumLang.Arabic : Return "عرض موقوف"
                    Case EnumLang.English : Return "Stopped Offer"
                End Select
        End Select
        Return MC_SharedTranslation.MC_Translation.Keyword_Not_Specified()
    End Function
    ''' <summary>
    ''' Sets the status of every price row of the item to NotActive inside the caller's transaction.
    ''' There is no error handling, so failures reach the caller, who must roll back. DBTrans must
    ''' not be Nothing, because its Connection is used directly.
    ''' </summary>
    Public Sub Disable_AllSpecialOffers_OnSpecificItem_InTrans_NoExHandling(ByVal ItemID_ As Integer, ByVal DBTrans As SqlTransaction)
        ' The command is bound to the transaction in its constructor, so it runs inside that
        ' transaction on the connection the caller has already opened.
        Using Cmd As New SqlCommand("update itemprices set status=@disabledstatus where itemcode=@itemcode", DBTrans.Connection, DBTrans)
            With Cmd.Parameters
                .AddWithValue("@itemcode", ItemID_)
                .AddWithValue("@disabledstatus", SystemEnums.EnumItemPriceStatus.NotActive)
            End With
            Cmd.ExecuteNonQuery()
        End Using
    End Sub
End Class
