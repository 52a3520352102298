' Reads and writes rows of the SQL Server table ClientsAssets, one ClientsAssetInfo per row.
' LoadItem reads a row, SaveData inserts or updates one, DeleteItem and the DeleteSomeItems
' overloads remove rows, GetDataTable builds filtered, grouped, sorted and optionally paged
' selects through Getfilters and GetSortQuery, and UpdateDataTable writes back the changed rows of
' a DataTable. Column, parameter and DataRow names all come from GetColumnName, which keeps the
' enum and the SQL text in step. Each write method takes an optional SqlTransaction: given one, it
' runs on that connection and leaves commit and rollback to the caller; otherwise it opens its
' own. The per-column properties share the one-record cache DataObj, which LoadItem fills.
Imports System.Text
Imports System.Data.SqlClient

''' <summary>
''' The instance holds no connection between calls. Every method makes or borrows one for the call
''' alone, so the only state kept is the cached record, which Dispose drops.
''' </summary>
Public Class ClientsAssets_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' One row of ClientsAssets as plain fields. String fields start as empty strings and numbers
    ''' at zero, so a column that is NULL in the database, or that GetListDataObj was not asked for,
    ''' keeps that default and never becomes Nothing. A Serial of 0 tells SaveData to insert.
    ''' </summary>
    Public Class ClientsAssetInfo
        Public Serial As Integer
        Public Status As Integer
        Public Name As String = ""
        Public Client As Integer
        Public AssetType As Integer
        Public Remarks As String = ""
        Public Description As String = ""
        Public Scode As Integer
        Public Owner As Integer
        Public Emailconnector As Integer
        Public Createdon As Integer
        ''' <summary>
        ''' SaveData never writes this column. It is read back by LoadItem and GetListDataObj, and
        ''' it is written only through its own property setter or through UpdateDataTable when
        ''' listed in its Columns.
        ''' </summary>
        Public Servernow As Date
        Public Notifylist As String = ""
    End Class

    ''' <summary>
    ''' One member per table column, each turned into its SQL name by GetColumnName. NoColumnName
    ''' maps to an empty name and lets a criterion in Getfilters write no column at all. A new
    ''' column needs a case in GetColumnName, LoadItem, SaveData and GetListDataObj, plus a
    ''' property, before it is handled everywhere.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Status
        Name
        Client
        AssetType
        Remarks
        Description
        Scode
        Owner
        Emailconnector
        Createdon
        Servernow
        Notifylist
        NoColumnName
    End Enum
    ''' <summary>
    ''' DeleteItem returns Error_ only when it runs without a caller's transaction; inside one, a
    ''' failure is thrown instead of returned.
    ''' </summary>
    Public Enum EnumDeleteClientsAsset
        Error_
        Success
    End Enum

    ''' <summary>
    ''' One key of an order by clause, rendered by GetSortQuery as the bracketed column name,
    ''' followed by desc when IsDesc is set and otherwise sorting ascending.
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
    ''' One filter condition as Getfilters renders it. ConditionType is the connector written before
    ''' the condition, so even the first criterion needs one to join the base Serial&lt;&gt;0
    ''' condition. Position opens or closes a bracket around a group, and ContainsType joins the
    ''' words of a Contains search in GetSearchQuery.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' What KeyValue must hold depends on DataType: any object whose ToString is the text for
        ''' Txt, something convertible to Integer for Int, a RangeInfo for RangeValues, and whatever
        ''' GetSerialsStrFromList accepts for ListOfInteger.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' With only the first four arguments the criterion is joined with and, has no brackets,
        ''' and joins the words of a Contains search with And.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, _
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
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
    ''' Cache of one record, shared by all the Get/Set properties. A getter returns its field only
    ''' for the Serial it holds, and loads any other Serial.
    ''' </summary>
    Private DataObj As ClientsAssetInfo = Nothing
    ''' <summary>
    ''' Both values are passed to the base constructor; every connection this class opens later is
    ''' built from ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
#Region "Load Item"
    ''' <summary>
    ''' Reads every column of the row with this Serial. When no row matches, the result is a fresh
    ''' ClientsAssetInfo with Serial 0 and default fields, not Nothing; when the database call fails
    ''' it is Nothing. With UpdateInternalObj either outcome replaces DataObj, so a miss or failure
    ''' leaves the cache holding Serial 0 or nothing, and the next getter for a real Serial loads
    ''' again.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ClientsAssetInfo
        LoadItem = New ClientsAssetInfo
        Using Con As New SqlClient.SqlConnection(ConStr)
            ' select * returns every column, so each one can be read below by the name
            ' GetColumnName gives it, and Serial is passed as a parameter.
            Using Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("select * from [ClientsAssets] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                Cmd.Parameters.AddWithValue("@Serial", Serial)
                Dim Reader As SqlClient.SqlDataReader
                Try
                    Con.Open()
                    Reader = Cmd.ExecuteReader
                    ' Only the first row is read. Serial is copied from the argument rather than
                    ' the reader, and only when a row was found, so a miss leaves it at 0.
                    If Reader.Read Then
                        LoadItem.Serial = Serial
                        ' Each column is copied only when it is not DBNull, so a NULL keeps the
                        ' field's default: 0, an empty string, or the default Date value for
                        ' Servernow.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then
                            LoadItem.Status = CType(Reader(GetColumnName(EnumColumns.Status)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Name))) Then
                            LoadItem.Name = CType(Reader(GetColumnName(EnumColumns.Name)), String)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Client))) Then
                            LoadItem.Client = CType(Reader(GetColumnName(EnumColumns.Client)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.AssetType))) Then
                            LoadItem.AssetType = CType(Reader(GetColumnName(EnumColumns.AssetType)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Remarks))) Then
                            LoadItem.Remarks = CType(Reader(GetColumnName(EnumColumns.Remarks)), String)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Description))) Then
                            LoadItem.Description = CType(Reader(GetColumnName(EnumColumns.Description)), String)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then
                            LoadItem.Scode = CType(Reader(GetColumnName(EnumColumns.Scode)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Owner))) Then
                            LoadItem.Owner = CType(Reader(GetColumnName(EnumColumns.Owner)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Emailconnector))) Then
                            LoadItem.Emailconnector = CType(Reader(GetColumnName(EnumColumns.Emailconnector)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Createdon))) Then
                            LoadItem.Createdon = CType(Reader(GetColumnName(EnumColumns.Createdon)), Integer)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then
                            LoadItem.Servernow = CType(Reader(GetColumnName(EnumColumns.Servernow)), Date)
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Notifylist))) Then
                            LoadItem.Notifylist = CType(Reader(GetColumnName(EnumColumns.Notifylist)), String)
                        End If
                    End If
                    ' These closing lines run only on success. On an exception control jumps to
                    ' the Catch, and the Using blocks still dispose the command and the
                    ' connection.
                    Reader.Close()
                    Reader = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: ClientsAssets.LoadItem")
                    ' Nothing marks a failed read, as distinct from the empty object returned when
                    ' no row matches.
                    LoadItem = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced even when the result is Nothing, which empties it.
        If UpdateInternalObj Then
            DataObj = LoadItem
        End If
    End Function

#End Region

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial, writing all eleven
    ''' columns but Serial and Servernow from parameters. The result carries the serial and Success,
    ''' with the new identity on insert, or 0 with SavedBefore on SQL error 2601 and 0 with Error_
    ''' on any other failure. Errors are logged and never rethrown, even inside a caller's
    ''' transaction, so that caller must check the result before committing. DataObj is not touched,
    ''' so a getter for the same Serial can return the old values.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer,
                             ByVal Status As Integer,
                             ByVal Name As String,
                             ByVal Client As Integer,
                             ByVal AssetType As Integer,
                             ByVal Remarks As String,
                             ByVal Description As String,
                             ByVal Scode As Integer,
                             ByVal Owner As Integer,
                             ByVal Emailconnector As Integer,
                             ByVal Createdon As Integer,
                             ByVal Notifylist As String,
                            Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim R As New SaveResult
        Dim Con As SqlConnection = Nothing
        Dim SQLStr As StringBuilder
        Dim TransActionUsedFlag As Boolean = False
        ' Without a transaction a new connection is made here and opened just before execution.
        ' With one, its connection is used, and it is already open because the transaction was
        ' begun on it.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            TransActionUsedFlag = True
        End If

        SQLStr = New StringBuilder
        ' The insert ends with set @newcode=@@identity, which returns the identity produced in
        ' this session through the output parameter added below.
        If Serial = 0 Then
            SQLStr.Append("Insert Into ClientsAssets (" & _
                          "[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Name)).Append("],[").Append(GetColumnName(EnumColumns.Client)).Append("],[").Append(GetColumnName(EnumColumns.AssetType)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Description)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Owner)).Append("],[").Append(GetColumnName(EnumColumns.Emailconnector)).Append("],[").Append(GetColumnName(EnumColumns.Createdon)).Append("],[").Append(GetColumnName(EnumColumns.Notifylist)).Append("]" & _
                          ") Values (" & _
                          "@Status,@Name,@Client,@AssetType,@Remarks,@Description,@Scode,@Owner,@Emailconnector,@Createdon,@Notifylist" & _
                          ") set @newcode=@@identity")
        Else
            ' The where clause spells Serial literally instead of calling GetColumnName, which
            ' returns the same text for EnumColumns.Serial.
            SQLStr.Append("UPDATE ClientsAssets SET " & _
                          "[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status," & _
                          "[").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name," & _
                          "[").Append(GetColumnName(EnumColumns.Client)).Append("]= @Client," & _
                          "[").Append(GetColumnName(EnumColumns.AssetType)).Append("]= @AssetType," & _
                          "[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks," & _
                          "[").Append(GetColumnName(EnumColumns.Description)).Append("]= @Description," & _
                          "[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode," & _
                          "[").Append(GetColumnName(EnumColumns.Owner)).Append("]= @Owner," & _
                          "[").Append(GetColumnName(EnumColumns.Emailconnector)).Append("]= @Emailconnector," & _
                          "[").Append(GetColumnName(EnumColumns.Createdon)).Append("]= @Createdon," & _
                          "[").Append(GetColumnName(EnumColumns.Notifylist)).Append("]= @Notifylist " & _
                          "where Serial=@Serial")
        End If

        ' The finished SQL text is copied into the command, so the builder is no longer needed
        ' after this line.
        Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
            SQLStr = Nothing
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                ' Every parameter is added in both cases. The insert leaves @Serial unused and the
                ' update never assigns @newcode, and SQL Server accepts declared parameters that
                ' the text does not use. Each name is built from GetColumnName, so it matches the
                ' literal @Status, @Name and so on in the SQL only while each column name equals
                ' its enum name.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.AssetType), AssetType)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Description), Description)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Owner), Owner)
                .AddWithValue("@" & GetColumnName(EnumColumns.Emailconnector), Emailconnector)
                .AddWithValue("@" & GetColumnName(EnumColumns.Createdon), Createdon)
                .AddWithValue("@" & GetColumnName(EnumColumns.Notifylist), Notifylist)
                ' @newcode is an Int output parameter; only the insert text assigns it, and its
                ' value is read after execution.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection with a pending local transaction must be enlisted in it,
            ' or SqlClient refuses to execute it.
            If TransActionUsedFlag Then
                Cmd.Transaction = DBTrans
            End If
            Try
                If Not TransActionUsedFlag Then
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                ' Example: SaveData(0, ...) returns the identity of the new row, while
                ' SaveData(42, ...) returns 42 whether or not a row with that serial exists,
                ' because an update that matches no row raises no error and the affected count is
                ' not read.
                If Serial = 0 Then
                    Serial = Cmd.Parameters("@newcode").Value
                End If
                If Not TransActionUsedFlag Then
                    Con.Close()
                End If
                R.Finish(Serial, Result.Success, "")

            Catch ex As SqlException
                LogError(ex, " ::ClientsAssets.SaveData")
                ' 2601 is SQL Server's number for a duplicate key in a unique index, which becomes
                ' SavedBefore. Every other SQL error, 2627 for a unique constraint included,
                ' becomes Error_.
                If ex.Number = 2601 Then
                    R.Finish(0, Result.SavedBefore, "")
                Else
                    R.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ClientsAssets.SaveData")
                R.Finish(0, Result.Error_, "")
            Finally
                ' A connection made here is disposed after success and failure alike. A caller's
                ' connection is left open for its transaction.
                If Not TransActionUsedFlag Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return R
    End Function

    ''' <summary>
    ''' Deletes the row with this Serial. A Serial with no row still gives Success, because the
    ''' affected count is not read, and DataObj is left as it is. Without a transaction, a failure
    ''' is logged and returned as Error_. Inside one it is logged and a new Exception with no
    ''' message or inner exception is thrown, which the loops in DeleteSomeItems and UpdateDataTable
    ''' rely on to stop and roll back.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteClientsAsset
        Dim Ret As EnumDeleteClientsAsset
        Dim Con As SqlConnection = Nothing
        Dim TransActionUsedFlag As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            TransActionUsedFlag = True
        End If
        Using Cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("DELETE FROM ClientsAssets WHERE Serial=@Serial", Con)
            Cmd.CommandType = CommandType.Text
            With Cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                ' Enlisting is done inside the Try, so an error from it is handled and logged like
                ' a failed delete.
                If TransActionUsedFlag Then
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                Cmd.ExecuteNonQuery()
                If Not TransActionUsedFlag Then
                    Con.Close()
                End If

                Ret = EnumDeleteClientsAsset.Success
            Catch ex As Exception
                LogError(ex, " ::ClientsAssets.DeleteItem")
                If TransActionUsedFlag Then
                    Throw New Exception
                Else
                    Ret = EnumDeleteClientsAsset.Error_
                End If
            Finally
                If Not TransActionUsedFlag Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Ret
    End Function

    ''' <summary>
    ''' Deletes each listed serial through DeleteItem inside one transaction: the caller's, or one
    ''' begun here on a new connection. The first failure stops the loop, and a transaction begun
    ''' here is rolled back with False returned, so either every row goes or none does. Inside a
    ''' caller's transaction the failure is logged and a bare Exception is thrown, and rolling back
    ''' is left to the caller. An empty list deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Ret As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim TransActionUsedFlag As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            TransActionUsedFlag = True
        End If
        Try
            If Not TransActionUsedFlag Then
                Con.Open()
                ' DBTrans is ByRef, so a caller variable passed in as Nothing holds this transaction
                ' during the call. It is set back to Nothing once committed or rolled back.
                DBTrans = Con.BeginTransaction()
            End If

            Dim Serial As Integer
            For Each Serial In Serials
                ' Passing DBTrans makes DeleteItem reuse this connection and throw on failure,
                ' which sends control to the Catch below.
                If DeleteItem(Serial, DBTrans) <> EnumDeleteClientsAsset.Success Then Throw New Exception
            Next
            ' Only a transaction begun here is committed. A caller's transaction is left pending
            ' for the caller to finish.
            If Not TransActionUsedFlag Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If
            Ret = True
        Catch ex As Exception
            LogError(ex, " ::ClientsAssets.DeleteSomeItems")
            Ret = False
            If TransActionUsedFlag Then
                Throw New Exception
            Else
                ' DBTrans is still Nothing when Open or BeginTransaction itself failed, so a
                ' rollback is attempted only once a transaction exists.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Con.Dispose()
            End If
        End Try
        Return Ret
    End Function
    ''' <summary>
    ''' Collects the Serial of every row that matches Filters through GetDataTable, inside DBTrans
    ''' when one is given, and hands them to the list overload for deletion. Nothing or an empty
    ''' filter list makes Getfilters return an empty string, which leaves only the base
    ''' Serial&lt;&gt;0 condition, so every row with a nonzero Serial is deleted.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Ret As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        Dim R As DataRow
        ' Outside a transaction a failed select is logged and the DataSet is returned as filled;
        ' if it holds no table, the check below returns False. Inside a transaction the failure is
        ' thrown instead.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each R In Ds.Tables(0).Rows
            Serials.Add(CType(R(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        ' When no row matches, the list is empty and the overload still returns True.
        If DeleteSomeItems(Serials, DBTrans) Then
            Ret = True
        End If
        Return Ret
    End Function


    ''' <summary>
    ''' Builds one select over ClientsAssets from the chosen columns, the base condition
    ''' Serial&lt;&gt;0, the filter text from Getfilters, an optional group by and a sort, and fills
    ''' a DataSet whose tables are renamed d0, d1 and so on. Without paging, d0 holds the rows,
    ''' capped by ResultsCount when it is above 0. With an enabled RowNumber range the select
    ''' becomes a CTE named tbl: d0 holds the requested page, and d1 holds one row whose RowsCount
    ''' is the number of rows in tbl. Errors are logged, and they are rethrown only inside a
    ''' transaction.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), _
                                 ByVal Filters As List(Of Criteria), _
                                 Optional ByVal RowNumber As RangeInfo = Nothing, _
                                 Optional ByVal ResultsCount As Integer = Nothing, _
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                 Optional ByVal RandomResults As Boolean = False, _
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, _
                                 Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet


        Dim sqlStr As New StringBuilder
        Dim Plist As New List(Of SqlParameter)

        Dim IsPaging As Boolean = False
        ' Paging depends only on RowNumber.Enable, so a RangeInfo that is present but disabled
        ' behaves like no paging.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            IsPaging = True
        End If

        With sqlStr
            If IsPaging Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' ResultsCount is an Integer, so its Nothing default is 0, which means no top
                ' clause.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            ' Every column is followed by a comma. With paging the last comma separates the
            ' columns from Row_number(); without paging it is removed below.
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            Dim IsSortColumn As Boolean = False
            If IsPaging Then
                ' Row_number() numbers the rows in the requested sort order, and the outer select
                ' then keeps only the numbers inside the range, which gives one page.
                .Append("Row_number() over ( order by ")

                'Compute sort column
                IsSortColumn = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery's text begins with " order by ", which the over clause
                        ' already has, so that prefix is cut off. RandomResults can add newid() to
                        ' the numbering order here, but when no sort columns are given it has no
                        ' effect on a paged query.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsSortColumn = False
                    End If
                Else
                    IsSortColumn = False
                End If
                If Not IsSortColumn Then


                    ' EnumColumns contains Serial, so this loop finds it unless a group by leaves
                    ' serial out. Rows are numbered by serial whenever no sort columns are given and
                    ' serial is grouped or no group by is used.
                    Dim Colsx() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To Colsx.Length - 1
                        If Colsx(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsSortColumn = True
                            Exit For
                        End If
                    Next
                   

                    ' When grouping leaves Serial out, the rows are numbered by the first selected
                    ' column instead. Example: Cols {Client} with GroupBy {Client} and no sort
                    ' columns gives Row_number() over ( order by Client).
                    If Not IsSortColumn Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The number is aliased RowNumber, and the outer where and order by read it by
                ' that name.
                .Append(") as 'RowNumber'")
            Else
                ' Without paging, the comma after the last column is removed here.
                .Remove(.Length - 1, 1)
            End If
            ' Serial<>0 is always the first condition, so rows with Serial 0 are never returned,
            ' and the text from Getfilters can always begin with its own connector.
            .Append(" From [ClientsAssets] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            .Append(Getfilters(Filters, Plist))


            ' The group by columns are joined with commas and the last comma is removed. SQL
            ' Server accepts the query only when every selected column is grouped or aggregated.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each Col As EnumColumns In GroupBy
                    .Append(GetColumnName(Col)).Append(",")
                Next
                .Remove(.Length - 1, 1)

            End If
            ' Without paging, the sort comes last, after any group by. GetSortQuery returns an
            ' empty string when there are no sort columns and RandomResults is False.
            If Not IsPaging Then
                .Append(GetSortQuery(SortColumns, RandomResults))

            Else
                .Append(")select ")
                ' Str keeps the text up to ")select " so the same CTE can open a second statement,
                ' which counts the rows in tbl. ResultsCount and the range do not limit that
                ' count.
                Dim Str As String = .ToString

                ' In paged mode ResultsCount caps the rows of the page after the range filter, not
                ' the total count.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The bounds are converted with CInt and written into the SQL as numbers.
                    ' between includes both ends, so FromValue 11 and ToValue 20 return the ten
                    ' rows numbered 11 through 20.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(Str).Append(" count(*) as RowsCount from tbl")
                Str = Nothing
            End If
        End With

        Dim Ds As New DataSet("D")

        Dim Con As SqlConnection = Nothing
        'Initialize Connection Object
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        ' SqlDataAdapter.Fill opens a closed connection and closes it again afterwards, which is
        ' why no Open call appears here. A connection taken from DBTrans is already open and stays
        ' open.
        Using Cmd As New SqlClient.SqlCommand(sqlStr.ToString, Con)
            sqlStr = Nothing

            'Add paramters collection to the command object
            If Plist.Count > 0 Then
                ' The parameters that Getfilters made are moved onto this command; their names
                ' match the placeholders it wrote into the SQL.
                For Each P As SqlParameter In Plist
                    Cmd.Parameters.Add(P)
                Next
                Plist.Clear()
            End If
            Plist = Nothing

            If Not IsNothing(DBTrans) Then
                Cmd.Transaction = DBTrans
            End If
            Using Da As New SqlDataAdapter(Cmd)
                Try
                    Da.Fill(Ds)

                    ' The tables are renamed d0, d1 and so on in the order their result sets
                    ' arrive, so with paging d0 is the page and d1 the count.
                    For x As Integer = 0 To Ds.Tables.Count - 1
                        Ds.Tables(x).TableName = "d" & x
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ClientsAssets.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If

                End Try


            End Using
        End Using

        Return Ds
    End Function


    ''' <summary>
    ''' Writes back the Added, Modified and Deleted rows of Tablex inside one transaction and skips
    ''' unchanged rows. Added rows are inserted with the listed Columns and receive the new identity
    ''' in their Serial column. Modified rows are updated by PrimaryColumn, and Deleted rows go
    ''' through DeleteItem by their original Serial. AcceptChanges is not called, so row states stay
    ''' as they were. It returns True on success. On failure a transaction begun here is rolled back
    ''' and False is returned, while inside a caller's transaction a bare Exception is thrown.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim SQLStr As New StringBuilder("Insert Into ClientsAssets (")
        Dim SQLUpdateStr As New StringBuilder("Update ClientsAssets set ")
        Dim VluesStr As New StringBuilder
        ' Columns drives three lists at once: the insert columns, the insert values and the update
        ' set list, so each listed column must exist in Tablex under its GetColumnName name.
        ' Example: Columns {Status, Name} with PrimaryColumn Serial gives Insert Into
        ' ClientsAssets ([Status],[Name]) values (@Status,@Name); set @newcode=@@identity and
        ' Update ClientsAssets set Status=@Status,Name=@Name where Serial=@Serial.
        For Each C As EnumColumns In Columns
            SQLStr.Append("[").Append(GetColumnName(C)).Append("]").Append(",")
            ' The values list gets a comma before every entry but the first, while the other two
            ' builders add a comma after each entry and drop the last one afterwards.
            If VluesStr.Length <> 0 Then
                VluesStr.Append(",")
            End If
            VluesStr.Append("@").Append(GetColumnName(C))
            SQLUpdateStr.Append(GetColumnName(C)).Append("=@").Append(GetColumnName(C)).Append(",")
        Next
        SQLStr.Remove(SQLStr.Length - 1, 1)
        SQLStr.Append(") values (").Append(VluesStr.ToString).Append("); set @newcode=@@identity")
        VluesStr = Nothing
        SQLUpdateStr.Remove(SQLUpdateStr.Length - 1, 1) 'Remove last , 
        SQLUpdateStr.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Con As SqlConnection = Nothing
        Dim TransActionUsedFlag As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            TransActionUsedFlag = True
        End If


        ' One command object serves every row; its text and parameters are replaced for each row.
        Using Cmd As New SqlClient.SqlCommand("", Con)
            Try
                If Not TransActionUsedFlag Then
                    Con.Open()
                    ' DBTrans is ByRef, so a caller variable passed in as Nothing holds this
                    ' transaction during the call. It is set back to Nothing once committed or
                    ' rolled back.
                    DBTrans = Con.BeginTransaction
                End If
                ' At this point DBTrans is either the caller's transaction or the one begun above,
                ' and the command must be enlisted in it to run on this connection.
                Cmd.Transaction = DBTrans
                For Each R As DataRow In Tablex.Rows
                    ' Unchanged rows match neither branch and are not written.
                    If R.RowState = DataRowState.Modified OrElse R.RowState = DataRowState.Added Then
                        If R.RowState = DataRowState.Added Then
                            Cmd.CommandText = SQLStr.ToString
                        Else
                            Cmd.CommandText = SQLUpdateStr.ToString
                        End If

                        With Cmd.Parameters
                            ' The parameters are cleared first because an insert and an update
                            ' need different sets, and the previous row's values and @newcode must
                            ' not carry over.
                            .Clear()
                            For Each C As EnumColumns In Columns
                                ' Each value is sent as stored in the row, and a DBNull stays
                                ' DBNull.
                                .AddWithValue("@" & GetColumnName(C), R(GetColumnName(C)))
                            Next
                            If R.RowState = DataRowState.Added Then
                                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                            Else
                                ' The key comes from the row's current version, so changing the
                                ' key column in the row changes which database row this update
                                ' targets.
                                .AddWithValue("@" & GetColumnName(PrimaryColumn), R(GetColumnName(PrimaryColumn)))
                            End If
                        End With
                        Cmd.ExecuteNonQuery()
                        If R.RowState = DataRowState.Added Then
                            ' The new identity always goes into the Serial column, whatever
                            ' PrimaryColumn is, and the row stays in the Added state.
                            R(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                        End If
                    ElseIf R.RowState = DataRowState.Deleted Then
                        ' A deleted row's current values cannot be read, so its Serial comes from its
                        ' Original version. Inside the transaction DeleteItem throws on failure,
                        ' which stops the loop and rolls back.
                        DeleteItem(R(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End If
                Next

                If Not TransActionUsedFlag Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                UpdateDataTable = True
            Catch ex As Exception
                LogError(ex, " ::ClientsAssets.UpdateDataTable")
                UpdateDataTable = False
                If TransActionUsedFlag Then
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
    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction or random order, then maps each row of the first
    ''' table to a ClientsAssetInfo, filling only the fields named in Cols; the other fields keep
    ''' their defaults. Each listed column is read from the row by name, so Cols must match what the
    ''' query returns. With paging, only the page table is read and the RowsCount table is ignored.
    ''' On any error the failure is logged and Nothing is returned instead of a list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), _
                                 ByVal Filters As List(Of Criteria), _
                                 Optional ByVal RowNumber As RangeInfo = Nothing, _
                                 Optional ByVal ResultsCount As Integer = Nothing, _
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing, _
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ClientsAssetInfo)

        Dim Lst As New List(Of ClientsAssetInfo)
        Try
            ' If the DataSet comes back with no table, Tables(0) throws here and the Catch returns
            ' Nothing.
            Dim ObjDataTable As DataTable = GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0)
            For Each R As DataRow In ObjDataTable.Rows
                Dim Obj As New ClientsAssetInfo
                For Each C As EnumColumns In Cols

                    ' NoColumnName has no case, so listing it in Cols sets nothing.
                    Select Case C
                        Case EnumColumns.Serial
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Serial = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Status = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Name
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Name = CType(R(GetColumnName(C)), String)
                            End If
                        Case EnumColumns.Client
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Client = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.AssetType
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.AssetType = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Remarks
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Remarks = CType(R(GetColumnName(C)), String)
                            End If
                        Case EnumColumns.Description
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Description = CType(R(GetColumnName(C)), String)
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Scode = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Owner
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Owner = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Emailconnector
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Emailconnector = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Createdon
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Createdon = CType(R(GetColumnName(C)), Integer)
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Servernow = CType(R(GetColumnName(C)), Date)
                            End If
                        Case EnumColumns.Notifylist
                            If Not IsDBNull(R(GetColumnName(C))) Then
                                Obj.Notifylist = CType(R(GetColumnName(C)), String)
                            End If
                    End Select
                Next
                Lst.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: ClientsAssets.GetListDataObj")
            Lst = Nothing
        End Try
        Return Lst
    End Function

    ''' <summary>
    ''' Builds a ClientsAssetInfo from the given values without touching the database or DataObj.
    ''' Unlike SaveData, it also takes Servernow.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer,
                             ByVal Status As Integer,
                             ByVal Name As String,
                             ByVal Client As Integer,
                             ByVal AssetType As Integer,
                             ByVal Remarks As String,
                             ByVal Description As String,
                             ByVal Scode As Integer,
                             ByVal Owner As Integer,
                             ByVal Emailconnector As Integer,
                             ByVal Createdon As Integer,
                             ByVal Servernow As Date,
                             ByVal Notifylist As String) As ClientsAssetInfo
        GetObject = New ClientsAssetInfo
        With GetObject
            .Serial = Serial
            .Status = Status
            .Name = Name
            .Client = Client
            .AssetType = AssetType
            .Remarks = Remarks
            .Description = Description
            .Scode = Scode
            .Owner = Owner
            .Emailconnector = Emailconnector
            .Createdon = Createdon
            .Servernow = Servernow
            .Notifylist = Notifylist
        End With


    End Function

#Region " Get / Set  Functions "

#Region " Status Info "
    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Status. With UpdateDB, the column is
    ''' written for that Serial. With UpdateInternalObj, the cache is updated too if it holds
    ''' Serial; otherwise it is left alone and the next getter loads the row.
    ''' </summary>
    Default Property [Status](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' A cached record is returned only for its own Serial. Otherwise the row is loaded,
            ' and that load then becomes the cache.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal Value As Integer)
            ' With UpdateDB False the database is skipped, and only the cache can change.
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                ' The new value goes in as a parameter, and Serial is appended as an integer
                ' literal. Example: Serial 42 gives Update ClientsAssets set [Status]=@Status
                ' where Serial=42.
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        ' An update that matches no row raises no error, so setting a value for a
                        ' Serial with no row quietly changes nothing.
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown in a new Exception
                        ' that carries it, so the caller can roll back, and it is not logged here.
                        ' Outside a transaction it is logged and then thrown the same way, so the
                        ' cache below is not updated.
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Status")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Only a cache that already holds this Serial takes the value; otherwise the next
                ' getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Status = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Name Info "
    ''' <summary>
    ''' Reads and writes the Name column the same way the Status property does its own. It is not
    ''' the default property, so it is always called as Name(serial). The setter's DBTrans is ByVal,
    ''' so nothing is handed back through it.
    ''' </summary>
    Property [Name](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Name
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Name)
                ' Example: Serial 7 gives Update ClientsAssets set [Name]=@Name where Serial=7,
                ' with the string sent as the @Name parameter.
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Name")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Client Info "
    ''' <summary>
    ''' Same get and set path, for the Client column. Its errors are logged under the tag "
    ''' ::ClientsAssets.Client" before being rethrown.
    ''' </summary>
    Property [Client](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            ' The getter ignores UpdateDB, UpdateInternalObj and DBTrans. LoadItem opens its own
            ' connection, so a read inside a caller's transaction cannot see that transaction's
            ' uncommitted writes.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Client
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Client
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Client)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Client")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Client = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " AssetType Info "
    ''' <summary>
    ''' Same get and set path, for the AssetType column. Writing it with UpdateInternalObj False
    ''' leaves a cached copy of this Serial holding the old value until LoadItem replaces it.
    ''' </summary>
    Property [AssetType](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.AssetType
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).AssetType
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.AssetType)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.AssetType")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.AssetType = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Remarks Info "
    ''' <summary>
    ''' Same get and set path, for the Remarks text column. Reading it loads the whole row through
    ''' LoadItem, not just this column.
    ''' </summary>
    Property [Remarks](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Remarks")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Remarks = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Description Info "
    ''' <summary>
    ''' Same get and set path, for the Description text column. The setter writes only this column,
    ''' and the other cached fields are not refreshed from the database.
    ''' </summary>
    Property [Description](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Description
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Description
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Description)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Description")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Description = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Scode Info "
    ''' <summary>
    ''' Same get and set path, for the Scode integer column.
    ''' </summary>
    Property [Scode](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Owner Info "
    ''' <summary>
    ''' Same get and set path, for the Owner column. Example: reading Owner(5) and then Name(5)
    ''' loads row 5 once; reading Owner(6) next loads row 6, which replaces row 5 in the cache.
    ''' </summary>
    Property [Owner](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Owner
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Owner
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Owner)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Owner")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Owner = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Emailconnector Info "
    ''' <summary>
    ''' Same get and set path, for the Emailconnector integer column.
    ''' </summary>
    Property [Emailconnector](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Emailconnector
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Emailconnector
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Emailconnector)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Emailconnector")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Emailconnector = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Createdon Info "
    ''' <summary>
    ''' Same get and set path, for the Createdon column, which is held as an Integer, not a Date.
    ''' </summary>
    Property [Createdon](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Createdon
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Createdon
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Createdon)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Createdon")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Createdon = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Servernow Info "
    ''' <summary>
    ''' Same get and set path, for the Servernow Date column. Apart from UpdateDataTable, this
    ''' setter is the only code here that writes the column, since SaveData leaves it out.
    ''' </summary>
    Property [Servernow](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal Value As Date)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = Value
                End If
            End If
        End Set
    End Property
#End Region
#Region " Notifylist Info "
    ''' <summary>
    ''' Same get and set path, for the Notifylist text column.
    ''' </summary>
    Property [Notifylist](ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Notifylist
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Notifylist
            End If
        End Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim SQLStr As New StringBuilder("Update ClientsAssets set ")
                Dim ColName As String = GetColumnName(EnumColumns.Notifylist)
                SQLStr.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Con As SqlConnection = Nothing
                Dim TransActionUsedFlag As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    TransActionUsedFlag = True
                End If
                Using Cmd As SqlCommand = New SqlCommand(SQLStr.ToString, Con)
                    SQLStr = Nothing
                    Cmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If TransActionUsedFlag Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If Not TransActionUsedFlag Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If TransActionUsedFlag Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::ClientsAssets.Notifylist")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not TransActionUsedFlag Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Notifylist = Value
                End If
            End If
        End Set
    End Property
#End Region

    ''' <summary>
    ''' Maps each enum member to its column name, which also serves as a parameter name after "@"
    ''' and as a DataRow column name. NoColumnName gives an empty string. A value outside the enum
    ''' falls to Col.ToString, which gives its number as text.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Client
                Return "Client"
            Case EnumColumns.AssetType
                Return "AssetType"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Description
                Return "Description"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Owner
                Return "Owner"
            Case EnumColumns.Emailconnector
                Return "Emailconnector"
            Case EnumColumns.Createdon
                Return "Createdon"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Notifylist
                Return "Notifylist"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                Return Col.ToString
        End Select
    End Function

#End Region

    ''' <summary>
    ''' Returns " order by " followed by the bracketed columns, each with " desc" when IsDesc is
    ''' set, joined by commas, and RandomResults adds newid() as the last key, or as the only key
    ''' when there are no columns. Example: Name descending then Serial gives " order by [Name]
    ''' desc,[Serial]", and with RandomResults " order by [Name] desc,[Serial],newid()". Nothing, or
    ''' no columns and no randomness, gives an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Str As New StringBuilder
        With Str
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each C As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(C.Column)).Append("]").Append(IIf(C.IsDesc, " desc", "")).Append(",")
                Next
                ' The comma after the last column is removed here.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                ' A non-empty builder means an order by was already written, so newid() joins it
                ' as the last key and only shuffles rows that tie on the earlier keys.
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
    ''' Builds the filter text that follows the base where clause and adds parameters for text,
    ''' range and other criteria to PList. Nothing gives an empty string. Each criterion is
    ''' written in order: connector, optional opening bracket, optional Contains prefix, column,
    ''' operation, value, then the closing parts.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim Str As New StringBuilder
        If IsNothing(Filters) Then Return Str.ToString
        With Str
            ' A criterion is written only when ConditionExist stays True; a disabled range skips
            ' the whole criterion, connector and brackets included.
            Dim ConditionExist As Boolean = True
            For Each C As Criteria In Filters
                ConditionExist = True
                If C.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(C.KeyValue) Then
                    ConditionExist = CType(C.KeyValue, RangeInfo).Enable
                End If
                If ConditionExist Then

                    Select Case C.ConditionType
                        Case EnumCondition_And_Or.And_
                            .Append(" and ")
                        Case EnumCondition_And_Or.OR_
                            .Append(" or ")
                        Case EnumCondition_And_Or.Empty_

                    End Select
                    Select Case C.Position
                        Case EnumConditionPosition.OpenBracket
                            .Append("(")

                    End Select
                    ' For Contains, the operation text and "(" come before the column, then ", ",
                    ' the parameter and ")". Example: a Contains criterion on Name, first in the
                    ' list with And_, writes " and ", the Contains operation text, then "(Name,
                    ' @Name0)".
                    Select Case C.Operation
                        Case EnumOperation.Contains
                            .Append(GetOperation(C.Operation)).Append("(")
                    End Select
                    ' NoColumnName writes no column, so the operation and the value follow the
                    ' connector directly.
                    Select Case C.ColName

                        Case EnumColumns.NoColumnName

                        Case Else
                            .Append(GetColumnName(C.ColName))
                    End Select

                    ' NO_Operation writes nothing between the column and the value.
                    Select Case C.Operation
                        Case EnumOperation.Contains
                            .Append(", ")
                        Case EnumOperation.NO_Operation

                        Case Else
                            .Append(GetOperation(C.Operation))
                    End Select

                    Select Case C.DataType
                        Case EnumDataType.Txt
                            ' Each text value gets its own parameter, named after the column and numbered by
                            ' PList.Count, so two text criteria on one column can stand in one query.
                            Dim PName As String = "@" & GetColumnName(C.ColName) & PList.Count
                            Select Case C.Operation
                                Case EnumOperation.Contains
                                    ' For Contains, the raw text becomes a search expression
                                    ' through GetSearchQuery before it is stored as the parameter
                                    ' value.
                                    PList.Add(New SqlParameter(PName, GetSearchQuery(C.KeyValue.ToString, C.ContainsType)))
                                Case Else
                                    PList.Add(New SqlParameter(PName, C.KeyValue.ToString))
                            End Select
                            .Append(PName)
                        Case EnumDataType.ListOfInteger
                            ' A ListOfInteger value is written into the SQL as the text
                            ' GetSerialsStrFromList returns, with no parameter.
                            .Append(GetSerialsStrFromList(C.KeyValue))
                        Case EnumDataType.Int
                            ' An Int value is written as an integer literal, and CType throws when
                            ' KeyValue cannot be converted.
                            .Append(CType(C.KeyValue, Integer))
                        Case EnumDataType.RangeValues
                            If ConditionExist Then
                                With CType(C.KeyValue, RangeInfo)
                                    ' Range bounds are written as From And To parameters, for
                                    ' example @Status0 And @Status1.
                                    Str.Append("@" & GetColumnName(C.ColName) & PList.Count).Append(" And @").Append(GetColumnName(C.ColName) & (PList.Count + 1))
                                    ' PList.Count grows by one after the first Add, so the two
                                    ' names added here match the two written above. Example: with
                                    ' two parameters already in the list, a range on Status writes
                                    ' @Status2 And @Status3 and adds them with FromValue and
                                    ' ToValue in that order.
                                    PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, .FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, .ToValue))
                                End With
                            End If
                        Case EnumDataType.No_DATA

                        Case Else
                            ' Any other data type gets one parameter holding the raw KeyValue,
                            ' named the same way; for example @Client4 when four parameters come
                            ' before it.
                            .Append("@" & GetColumnName(C.ColName) & PList.Count)
                            PList.Add(New SqlParameter("@" & GetColumnName(C.ColName) & PList.Count, C.KeyValue))
                    End Select

                    Select Case C.Operation
                        Case EnumOperation.Contains
                            .Append(")")
                    End Select
                    ' The closing bracket comes after the whole criterion, so a group needs
                    ' OpenBracket on its first criterion and CloseBracket on its last.
                    Select Case C.Position
                        Case EnumConditionPosition.CloseBracket
                            .Append(")")


                    End Select

                End If
            Next
        End With

        Return Str.ToString
    End Function
    ''' <summary>
    ''' Turns typed text into the search value for a Contains criterion. Words outside quotes are
    ''' joined by And or Or following ContainsType, and words inside a quoted phrase are joined by
    ''' near. Example: red car with And_ gives red And car, and "red car" blue with OR_ gives "red
    ''' near car" Or blue.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim Search As New StringBuilder
        ' Splitting on spaces drops the empty words that adjacent spaces would give.
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        With Search
            Dim OpenQuotes As Boolean = False
            Do While i < Words.Length
                If i <> 0 Then
                    If OpenQuotes Then
                        ' A quote standing alone as a word gets no near on either side and is
                        ' joined to its neighbour without a space. Example: " red car " becomes
                        ' "red near car".
                        If Words(i - 1) <> ControlChars.Quote And Words(i) <> ControlChars.Quote Then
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


                ' A word with an odd number of quote characters toggles the phrase state; one
                ' quoted at both ends leaves it as it was.
                If (Words(i).Length - Words(i).Replace(ControlChars.Quote, "").Length) Mod 2 = 1 Then
                    If OpenQuotes Then
                        OpenQuotes = False
                    Else
                        OpenQuotes = True
                    End If
                End If


                Search.Append(Words(i))
                i += 1
            Loop
        End With

        Return Search.ToString
    End Function
    ''' <summary>
    ''' Replaces common English words, the digits 0 to 9 and single letters with a space, ignoring
    ''' case, then collapses runs of whitespace and trims. The word boundaries in the pattern match
    ''' only whole words, so an is removed but animal stays. Example: The red car and a bike gives
    ''' red car bike.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim noise As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|" & _
                              "be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|" & _
                              "each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|" & _
                              "in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|" & _
                              "no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|" & _
                              "still|such|take|than|that|the|their|them|then|there|these|they|this|those|" & _
                              "through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|" & _
                              "which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|" & _
                              "s|t|u|v|w|x|y|z)\b\s?"
        Dim sNoiseWordsRemoved As String
        sNoiseWordsRemoved = Text.RegularExpressions.Regex.Replace(s, noise, " ", Text.RegularExpressions.RegexOptions.IgnoreCase) 'replaces the words with spaces
        ' The first replacement can leave two or more spaces where adjacent words were removed, so
        ' every run of whitespace is reduced to one space before trimming.
        sNoiseWordsRemoved = Text.RegularExpressions.Regex.Replace(sNoiseWordsRemoved, "\s+", " ") 'removes unnecessary spaces
        Return sNoiseWordsRemoved.Trim
    End Function

 
#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call, after which later calls do nothing more.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' The disposing argument is not consulted; the cached record is dropped either way, and no
        ' connection needs closing because none is held by the instance.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' SuppressFinalize tells the runtime not to run a finalizer for this object, since Dispose
        ' has already run.
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
