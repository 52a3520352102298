Partial Public Class ImItems_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' One cached row shared by LoadItem and the indexed properties. It holds a single row, not one
    ''' per Serial.
    ''' </summary>
    Private DataObj As ImItemInfo = Nothing
    Private disposedValue As Boolean = False        ' To detect redundant calls

    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Returns ImItems Object according to a primary key
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ImItemInfo
        ' A row that is not found still returns this object with defaults (Serial 0, Remarks "").
        ' Only an exception returns Nothing.
        Dim tObj As New ImItemInfo

        Using Cn As New SqlClient.SqlConnection(ConStr)
            ' Only the column name is joined into the text; the key value goes in as a parameter.
            Using cmdx As New SqlClient.SqlCommand("select * from [ImItems]" & " where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Cn)
                cmdx.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Cn.Open()
                    Dim RDR As SqlClient.SqlDataReader = cmdx.ExecuteReader
                    If RDR.Read Then
                        ' Serial is set from the argument only once a row was read, so a result
                        ' with Serial 0 means the row was not found.
                        tObj.Serial = Serial
                        ' A null column leaves the field at its default instead of failing the
                        ' cast.
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Itemcode))) Then tObj.Itemcode = RDR(GetColumnName(EnumColumns.Itemcode))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Price))) Then tObj.Price = RDR(GetColumnName(EnumColumns.Price))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Qty))) Then tObj.Qty = RDR(GetColumnName(EnumColumns.Qty))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Qty2))) Then tObj.Qty2 = RDR(GetColumnName(EnumColumns.Qty2))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Remarks))) Then tObj.Remarks = RDR(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Sidetype))) Then tObj.Sidetype = RDR(GetColumnName(EnumColumns.Sidetype))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Sidecode))) Then tObj.Sidecode = RDR(GetColumnName(EnumColumns.Sidecode))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Packsize))) Then tObj.Packsize = RDR(GetColumnName(EnumColumns.Packsize))
                        If Not IsDBNull(RDR(GetColumnName(EnumColumns.Packcode))) Then tObj.Packcode = RDR(GetColumnName(EnumColumns.Packcode))
                    End If
                    ' On an exception these lines are skipped, and the Using blocks close the
                    ' connection, which also ends the reader.
                    RDR.Close() : RDR = Nothing
                    Cn.Close()
                Catch ex As Exception
                    LogError(ex, " :: ImItems.LoadItem")
                    tObj = Nothing
                End Try
            End Using            'cmdx
        End Using            'Cn
        ' The cache is replaced even by Nothing or by a not-found object, and that affects every
        ' property getter.
        If UpdateInternalObj Then DataObj = tObj
        Return tObj
    End Function

    ''' <summary>
    '''Save Record From ImItems. Store Result In Last Saved Id , And Last Result. 
    ''' </summary>
    ''' <param name="Serial">Send serial=0 to insert record</param>
    ''' <param name="DBTrans">Optional. It is used if you are using SQLTransaction</param>
    Public Function SaveData(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Price As Decimal, ByVal Qty As Decimal, ByVal Qty2 As Decimal, ByVal Remarks As String, ByVal Sidetype As Integer, ByVal Sidecode As Integer, ByVal Packsize As Decimal, ByVal Packcode As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        ' Serial 0 asks AddImItem to insert and report the new id in @newcode. Any other Serial is
        ' passed to the procedure and returned unchanged.
        Dim Res As New SaveResult
        Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
        Dim TransFlag As Boolean = False 'This Flag is used to follow up if i am using isolated connection or i am using transaction 

        ' With a transaction the caller owns the connection: it is never opened, closed or
        ' disposed here, and the command must join DBTrans.
        If IsNothing(DBTrans) Then
            myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
        Else
            myCn = DBTrans.Connection                  'if i am using transaction
            TransFlag = True
        End If
        Using cmdx As New SqlClient.SqlCommand("AddImItem", myCn)

            cmdx.CommandType = CommandType.StoredProcedure
            With cmdx.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Price), Price)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty), Qty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty2), Qty2)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidetype), Sidetype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packsize), Packsize)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packcode), Packcode)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output  'To return the New ID.
            End With
            If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
            Try
                If Not TransFlag Then myCn.Open() 'if i am using isolated connection open it
                cmdx.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Output values are filled only after ExecuteNonQuery returns.
                    Serial = cmdx.Parameters("@newcode").Value
                End If
                If Not TransFlag Then myCn.Close()  'if i am using isolated connection i only and except closing
                Res.Finish(Serial, Result.Success, "")
            Catch Sqlx As SqlClient.SqlException 'using Duplicate UniqueIndex Value
                LogError(Sqlx, " ::ImItems.SaveData") 'to send this error in the mail
                ' 2601 is the SQL Server error for a duplicate key in a unique index. It is
                ' reported as SavedBefore with Serial 0.
                If Sqlx.Number = 2601 Then       'if entered value is Duplicate
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    ' Errors are returned in Res, not thrown, even inside a transaction, so a
                    ' caller holding DBTrans has to check the result before committing.
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ImItems.SaveData") 'to send this error in the mail
                Res.Finish(0, Result.Error_, "")
            Finally
                ' The method's own connection is disposed on every path, success or failure.
                If Not TransFlag Then  'if i am using isolated connection i only and except closing
                    myCn.Dispose()
                End If
            End Try
        End Using ' cmdx 

        Return Res
    End Function

    ''' <summary>
    ''' Deletes record From ImItems.
    ''' </summary>         
    Public Enum EnumDeleteImItem
        ''' <summary>
        ''' Error_ is the first member (0), so an unassigned result reads as Error_.
        ''' </summary>
        Error_
        Success
    End Enum

    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteImItem

        ' Stays Error_ unless the procedure reports "1".
        Dim Res As EnumDeleteImItem
        Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection

        Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
        If IsNothing(DBTrans) Then
            myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
        Else
            myCn = DBTrans.Connection                  'if i am using transaction
            TransFlag = True
        End If

        Using cmdx As New SqlClient.SqlCommand("DeleteImItem", myCn)
            cmdx.CommandType = CommandType.StoredProcedure
            With cmdx.Parameters
                ' The procedure reports its outcome through @errtxt, and only the text "1" counts
                ' as success.
                .Add("@errtxt", SqlDbType.NVarChar, 100).Direction = ParameterDirection.Output
                .AddWithValue("@Serial", Serial)
            End With
            Try

                If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                cmdx.ExecuteNonQuery()

                If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                ' Read after the connection closes; the output value stays on the parameter.
                Dim Resx As String = cmdx.Parameters("@errtxt").Value.ToString

                If Resx = "1" Then
                    Res = EnumDeleteImItem.Success
                Else
                    ' Under a transaction any other outcome is raised so the catch below rethrows
                    ' it. Without one the method returns Error_.
                    If TransFlag Then Throw New Exception
                End If
            Catch ex As Exception
                LogError(ex, " ::ImItems.DeleteItem") 'to send this error in the mail
                If TransFlag Then                            'if i am using Transaction THROW Exception to   rollback
                    ' The new exception carries no detail of the cause; only the log has it.
                    Throw New Exception
                Else                                         'if i am using isolated connection R: 
                    Res = EnumDeleteImItem.Error_
                End If
            Finally
                If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing
            End Try
        End Using 'cmdx
        Return Res
    End Function

    ''' <summary>
    ''' Deletes all serials in one transaction: its own when DBTrans is Nothing, otherwise the
    ''' caller's. The first failure stops the loop. An empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
        Dim TransFlag As Boolean = False 'This Flag is used to follow up if i am using isolated connection or i am using transaction 

        If IsNothing(DBTrans) Then
            myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
        Else
            myCn = DBTrans.Connection                   'if i am using transaction
            TransFlag = True
        End If
        Try
            If Not TransFlag Then
                myCn.Open()                                 'if i am using isolated connection open it
                ' DBTrans is ByRef, so during the call the caller's variable refers to this
                ' transaction. It is set back to Nothing once committed or rolled back.
                DBTrans = myCn.BeginTransaction
            End If
            For Each tSerial As Integer In Serials
                ' DeleteItem already throws under a transaction. This check also turns a
                ' non-Success result into the rollback path.
                If DeleteItem(tSerial, DBTrans) <> EnumDeleteImItem.Success Then Throw New Exception
            Next
            If Not TransFlag Then
                DBTrans.Commit()
                DBTrans = Nothing
                myCn.Close() 'if i am using isolated connection i only and except closing
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::ImItems.DeleteSomeItems") 'to send this error in the mail
            Res = False
            If TransFlag Then                          'if i am using Transaction THROW Exception to   rollback
                ' Under the caller's transaction the failure is passed up for the caller to roll
                ' back; nothing is rolled back here.
                Throw New Exception
            Else                                       'if i am using isolated connection R: 
                ' DBTrans is Nothing only when Open or BeginTransaction failed before a
                ' transaction existed.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                myCn.Dispose()
            End If
        End Try

        Return Res
    End Function

    ''' <summary>
    ''' Selects the matching serials first, then deletes them through the list overload. Nothing for
    ''' Filters matches every row whose Serial is not 0. No match deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False

        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Reads Tables(0) directly. If the select fails without a transaction, the DataSet has no
        ' tables and this line throws.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each rw As DataRow In Ds.Tables(0).Rows
            Serials.Add(rw(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(Serials, DBTrans) Then Res = True
        Return Res
    End Function

    ''' <summary>
    ''' Returns DataSet From ImItems
    ''' </summary>
    ''' <param name="Cols">Determined Columns return  . Empty List for All Columns </param>
    ''' <param name="Filters">Conditions or Nothing For ALl</param> 
    ''' <param name="RowNumber">Optional , Send Nothing For all results , Send for a range of Record</param>
    ''' <param name="ResultsCount">Optional, Top clause (0 ALL)  In case of not paging  (Range)</param>

    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet
        Dim SqlCmd As New Text.StringBuilder 'To Prepare SQL Statement
        Dim PList As New List(Of SqlClient.SqlParameter) 'To Save SQL Parameters By Values

        Dim IsPaging As Boolean = False  'To know if this Sql Statement is Paging OR  if Just Top ResultsCount OR  All Results
        ' Paging needs both a RangeInfo and Enable = True. A disabled RangeInfo falls back to top
        ' or to all rows.
        If Not IsNothing(RowNumber) Then If RowNumber.Enable Then IsPaging = True  'Just to make sure that Rownumber is Enalbed .. cause sometimes it is False

        With SqlCmd 'Used to save time because you will Avoid using this Qualifier with Every Usage .. as Shortcut to Write Less code

            If IsPaging Then
                ' The query is wrapped in a CTE named tbl so the outer select can filter on the
                ' computed RowNumber, which a where clause in the same select cannot reference.
                .Append("with tbl as (select ") 'In Case of Paging  / I have used with .. Just to Reduce  number of conditions
            Else
                .Append("select ") 'If Not Paging
                ' Top is only added here when not paging. Under paging it goes on the outer select
                ' instead, so it limits the page rather than the numbered set.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")   'To add Top ResultsCount to this Select Statement  , OR use It to Reduce .. When i use Paging
            End If

            'Execute :'   select ColNames, . .  ColNames    FROM [ImItems]
            'Cols Are Names Of Columns U need to Be Returned. In Case U Dont send any Col Names ... the loop will Not be executed
            If Cols.Count = 0 Then .Append("*,") ' An empty Cols selects all columns; its comma is treated as a column's.
            For Each tCol As EnumColumns In Cols
                ' Every column is followed by a comma. Under paging the comma separates the last
                ' column from Row_number; otherwise it is removed just below.
                .Append(GetColumnName(tCol)).Append(",")   'Add The Name Of the column and Comma
            Next
            If IsPaging Then

                'in case of paging we have to identify RowNumber
                'Execute: select ColNames,ROW_NUMBER() Over (Order By PrimaryKey) as RowNumber FROM [ImItems]
                'Over Used to Sort this Virtual Column(RowNumber)
                .Append("Row_number() over ( order by ") 'this is the column collection sorted by
                Dim SortAdded = True 'just to make sure that user defined sort is exist and valid
                If Not IsNothing(SortColumns) Then      'To check that List Not Set To Nothing
                    If SortColumns.Count > 0 Then       'To Check List Must Have at least one item to sort by
                        ' GetSortQuery returns text starting with " order by ". The prefix is cut
                        ' off so only the column list lands inside over(...); for example " order
                        ' by [Price] desc" becomes "[Price] desc". When RandomResults is set,
                        ' ",newid()" follows, so rows that tie are numbered in random order.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else : SortAdded = False
                    End If
                Else : SortAdded = False
                End If
                ' Reached when no sort columns are given, including when only RandomResults is
                ' set, so random order is not applied under paging in that case.
                If Not SortAdded Then                         'Key cols just in case of Not User defined sort
                    ' EnumColumns contains a member named Serial, so this loop finds it unless a
                    ' group by leaves serial out. The fallback then takes Cols(0), which throws when
                    ' Cols is empty.
                    Dim ColNames As String() = [Enum].GetNames(GetType(EnumColumns)) 'to get All Columns in this table
                    For tCO = 0 To ColNames.Length - 1
                        If ColNames(tCO).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then .Append("serial") : SortAdded = True : Exit For  'if serial is one of column names then sort by serial
                    Next
                    If Not SortAdded Then .Append(GetColumnName(Cols(0)))  'just to make sure that not nothing is in sort by cols 
                End If
                ' The outer where clause filters on this RowNumber alias.
                .Append(") as 'RowNumber'")     'Just to lable Rownunmber
            Else : .Remove(.Length - 1, 1)  'Just to remove Extra comma after last columnName
            End If

            ' The fixed "Serial<>0" condition gives Getfilters something to join to, since every
            ' criterion begins with " and " or " or ". Rows whose Serial is 0 are never returned.
            .Append(" From ").Append("[ImItems] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ") 'From Table  ..  where has to be exist

            .Append(Getfilters(Filters, PList))   'here is the function that builds the conditions

            ' Group by columns are written as given. With grouping, every selected column must be
            ' grouped or the server rejects the query.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each tCol As EnumColumns In GroupBy
                        .Append(GetColumnName(tCol)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            ' Without paging the order by goes at the end. Under paging the order lives inside
            ' over(...), and the final select from tbl orders the page by RowNumber.
            If Not IsPaging Then 'in case of not paging (whether ALL OR Top) add order by here (if not (random))
                .Append(GetSortQuery(SortColumns, RandomResults))   'GetSortquery Does not Work in case of Random Query Under Paging
            Else
                .Append(")select ") ' Close with(         and start Final select                 (only in Case of Paging Query)

                ' The snapshot holds "with tbl as (select ... )select " so the count statement can
                ' reuse the same CTE, filters and parameters. Example for rows 11 to 20: "with tbl
                ' as (...)select * from tbl where RowNumber between 11 and 20;with tbl as
                ' (...)select count(*) as RowsCount from tbl". The count ignores top and the
                ' range, so it is the total of all matching rows.
                Dim str As String = .ToString 'Saving(with tbl as ... all codes without doing results count and where clause in RowNumber
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)   'in Case of RowsCount greater than zero use top ResultsCount otherwise get All results
                .Append(" * from tbl") 'Select * from tbl
                ' Always true here, since IsPaging is only set when Enable is true.
                If RowNumber.Enable Then  'in case of rownumber = true build where claues after from tbl
                    ' Row_number starts at 1 and between is inclusive, so FromValue 11 and ToValue
                    ' 20 give ten rows. Both bounds go through CInt and are written into the SQL
                    ' text as number literals.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The two statements come back as two result sets. Tables(0) is the page and
                ' Tables(1) holds the single RowsCount value. Both statements use the same
                ' parameter names, which is why one parameter list serves both.
                .Append(";").Append(str) 'Add ; to Separate Between paged query and whole rows query
                .Append(" count(*) as RowsCount from tbl") 'Used to return the whole rows count

                str = Nothing 'cleaning saving 
            End If

        End With ' SqlCmd

        Dim Ds As New DataSet("D")

        Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection

        If IsNothing(DBTrans) Then
            myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
        Else
            myCn = DBTrans.Connection                  'if i am using transaction
        End If

        ' From here on, a failure without a transaction is only logged, and the returned DataSet
        ' may then have no tables.
        Using cmdx As New SqlClient.SqlCommand(SqlCmd.ToString, myCn)
            SqlCmd = Nothing

            If PList.Count > 0 Then
                For Each strParam As SqlClient.SqlParameter In PList
                    cmdx.Parameters.Add(strParam)

                Next
                PList.Clear() 'clearing parameters List for Saving memory 
            End If
            PList = Nothing 'Setting Nothing for saving memory

            ' A command run on a connection that has a pending local transaction must be enlisted
            ' in it, or ADO.NET throws.
            If Not IsNothing(DBTrans) Then cmdx.Transaction = DBTrans 'Signing command to tranaction

            ' Fill opens and closes a closed connection itself, so the own-connection path needs
            ' no explicit Open. An already open transaction connection stays open.
            Using Da As New SqlClient.SqlDataAdapter(cmdx)
                Try
                    'DA.Fill here returns Ds dataset values that returned from sql in case of one statement
                    'it will return one table but in case of multiple statements it return mupltiple tables in Go of Ds.Tables
                    'in our sql we have 2 statements separated by ; one for results with condition and the other is just for getting Rowscount
                    'we should use it when we doing Paging
                    Da.Fill(Ds)
                    For x = 0 To Ds.Tables.Count - 1
                        ' Tables are renamed d0, d1 in result order, so in paging mode d0 is the
                        ' page and d1 the count.
                        Ds.Tables(x).TableName = "d" & x 'Just to assign a name for every table eg d0 , d1
                    Next

                Catch ex As Exception
                    LogError(ex, " ::ImItems.GetDataTable") 'to send this error in the mail
                    ' The original error reaches the caller only as message text in a plain
                    ' Exception, which the caller can use to roll back.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString) 'if i am using Transaction THROW Exception to   rollback
                End Try
            End Using ' Da
        End Using ' cmdx

        Return Ds
    End Function


    ''' <summary>
    '''  Saving Datatable from ImItems. Return True If There are No Errors
    ''' </summary>
    ''' <param name="Tablex">Must be Filled. Only Rows in RowStates ADD/Modify/Delete will be Affected</param>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean
        ' Columns drives both statements. Example with Itemcode and Price and key Serial: "Insert
        ' Into ImItems ([Itemcode],[Price]) values (@Itemcode,@Price); set @newcode=@@identity"
        ' and "Update ImItems set Itemcode=@Itemcode,Price=@Price where Serial=@Serial". Columns
        ' must not be empty, or the trailing-comma removal cuts into the statement text.
        Dim tSqlInsert As New Text.StringBuilder("Insert Into ImItems (") 'to save insert sql statement

        Dim tSqlUpdate As New Text.StringBuilder("Update ImItems set ") 'to save update sql statement
        Dim tstrlist As New Text.StringBuilder

        'here i take the names of colNames ... to preapare sql
        For Each tCol As EnumColumns In Columns
            tSqlInsert.Append("[").Append(GetColumnName(tCol)).Append("]").Append(",")

            If tstrlist.Length <> 0 Then tstrlist.Append(",") '  @Serial,@itemCode,@Price
            tstrlist.Append("@").Append(GetColumnName(tCol))

            tSqlUpdate.Append(GetColumnName(tCol)).Append("=@").Append(GetColumnName(tCol)).Append(",")
        Next
        tSqlInsert.Remove(tSqlInsert.Length - 1, 1) 'to remove extra comma (,)
        ' @@identity is the last identity value made in this session, and @newcode carries it
        ' back.
        tSqlInsert.Append(") values (").Append(tstrlist.ToString()).Append("); set @newcode=@@identity")  'to save last inserted value
        tstrlist = Nothing

        tSqlUpdate.Remove(tSqlUpdate.Length - 1, 1) 'to remove extra comma (,)
        tSqlUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection

        Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
        If IsNothing(DBTrans) Then
            myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
        Else
            myCn = DBTrans.Connection                  'if i am using transaction
            TransFlag = True
        End If

        Using cmdx As New SqlClient.SqlCommand("", myCn)

            Try
                If Not TransFlag Then
                    myCn.Open()                                 'if i am using isolated connection open it
                    ' The own transaction is stored in the ByRef DBTrans during the call and set
                    ' back to Nothing once committed or rolled back.
                    DBTrans = myCn.BeginTransaction
                End If
                cmdx.Transaction = DBTrans                      'signing cmdx On Tran

                ' Rows are handled in table order, and unchanged rows are skipped. Row states are
                ' not accepted here, so after a successful save rows stay Added, Modified or
                ' Deleted.
                For Each tRw As DataRow In Tablex.Rows          ' i am going to consider every row i changed 
                    Select Case CType(tRw, DataRow).RowState

                        Case DataRowState.Added, DataRowState.Modified
                            If tRw.RowState = DataRowState.Added Then cmdx.CommandText = tSqlInsert.ToString Else cmdx.CommandText = tSqlUpdate.ToString

                            With cmdx.Parameters            ' to Assign Datatable Value For Every SQL Parameters
                                ' The same command is reused for every row with a different
                                ' statement, so its parameters are cleared each time.
                                .Clear()
                                For Each tCol As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(tCol), tRw(GetColumnName(tCol)))
                                Next
                                ' Inserts get only the @newcode output; updates add the key value
                                ' for the where clause.
                                If tRw.RowState = DataRowState.Added Then cmdx.Parameters.Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output Else .AddWithValue("@" & GetColumnName(PrimaryColumn), tRw(GetColumnName(PrimaryColumn)))
                            End With

                            cmdx.ExecuteNonQuery()  'A- ExecuteNonQuery only used in case of no Data Retrieved and just Executing commands
                            ' The new id is written into the Serial column whatever PrimaryColumn
                            ' is, so the table needs a Serial column. Tablex is ByRef, so the
                            ' caller's table receives it.
                            If tRw.RowState = DataRowState.Added Then tRw(GetColumnName(EnumColumns.Serial)) = cmdx.Parameters("@newcode").Value

                        Case DataRowState.Deleted
                            ' Deleted rows only expose their original values. DeleteItem throws
                            ' under this transaction on failure, which sends everything to the
                            ' rollback.
                            DeleteItem(tRw(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)

                        Case Else 'No thing To Do

                    End Select
                Next

                If Not TransFlag Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    myCn.Close()                            'if i am using isolated connection i only and except closing
                End If

                Res = True
            Catch ex As Exception
                LogError(ex, " ::ImItems.UpdateDataTable") 'to send this error in the mail
                Res = False
                ' With the caller's transaction the error goes up for the caller to roll back.
                ' Only the method's own transaction is rolled back here.
                If TransFlag Then Throw New Exception       'if I am using transaction THROW Exception  to make the user do rollback
                If Not IsNothing(DBTrans) Then DBTrans.Rollback() ' in case of my transaction isolated 
                DBTrans = Nothing
                myCn.Dispose()
            End Try
        End Using ' cmdx
        Return Res
    End Function

    ''' <summary>
    ''' Maps the first result table to ImItemInfo objects. Only fields named in Cols are filled; the
    ''' rest keep defaults. With paging the page is used and the count table is ignored. Returns
    ''' Nothing on any failure.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ImItemInfo)
        Dim lstObj As New List(Of ImItemInfo)
        Try
            For Each Rw As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows 'create dataset object and filling it by the result of Query
                Dim tObj As New ImItemInfo
                ' Cols drives both the select list and this loop, so every column read here is
                ' present in the row.
                For Each tCol As EnumColumns In Cols 'loop on the key columns


                    Select Case tCol
                        Case EnumColumns.Serial
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Serial = Rw(GetColumnName(tCol))
                        Case EnumColumns.Itemcode
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Itemcode = Rw(GetColumnName(tCol))
                        Case EnumColumns.Price
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Price = Rw(GetColumnName(tCol))
                        Case EnumColumns.Qty
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Qty = Rw(GetColumnName(tCol))
                        Case EnumColumns.Qty2
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Qty2 = Rw(GetColumnName(tCol))
                        Case EnumColumns.Remarks
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Remarks = Rw(GetColumnName(tCol))
                        Case EnumColumns.Sidetype
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Sidetype = Rw(GetColumnName(tCol))
                        Case EnumColumns.Sidecode
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Sidecode = Rw(GetColumnName(tCol))
                        Case EnumColumns.Packsize
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Packsize = Rw(GetColumnName(tCol))
                        Case EnumColumns.Packcode
                                If Not IsDBNull(Rw(GetColumnName(tCol))) Then tObj.Packcode = Rw(GetColumnName(tCol))
                    End Select

                Next
                lstObj.Add(tObj)
            Next

        Catch ex As Exception
            LogError(ex, " :: ImItems.GetListDataObj")
            lstObj = Nothing
        End Try

        Return lstObj
    End Function

    ''' <summary>
    ''' Returns ImItemInfo Object Filled With Values
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Price As Decimal, ByVal Qty As Decimal, ByVal Qty2 As Decimal, ByVal Remarks As String, ByVal Sidetype As Integer, ByVal Sidecode As Integer, ByVal Packsize As Decimal, ByVal Packcode As Integer) As ImItemInfo
        ' Builds the object only. The database and the cache are not touched.
        Dim tObj As New ImItemInfo
        With tObj
            .Serial = Serial
            .Itemcode = Itemcode
            .Price = Price
            .Qty = Qty
            .Qty2 = Qty2
            .Remarks = Remarks
            .Sidetype = Sidetype
            .Sidecode = Sidecode
            .Packsize = Packsize
            .Packcode = Packcode
        End With
        Return tObj
    End Function

    ''' <summary>
    ''' One condition for Getfilters. ConditionType joins it to the text before it, Position opens
    ''' or closes a bracket around it, and ContainsType only matters for the Contains operation.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()
        End Sub

        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ColName = Column
            DataType = DataType_
            KeyValue = Value
            Operation = Operation_
            ConditionType = CondType
            Position = ConditionPosition
            ContainsType = ContainsSearchType
        End Sub

    End Class ' End of Criterias

    ''' <summary>
    ''' One order-by entry; entries apply in list order.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class ' End of SortColumn

    ''' <summary>
    ''' Plain holder. A field that is not loaded keeps its default: 0 for numbers and "" for
    ''' Remarks.
    ''' </summary>
    Public Class ImItemInfo
        Public Serial As Integer
        Public Itemcode As Integer
        Public Price As Decimal
        Public Qty As Decimal
        Public Qty2 As Decimal
        Public Remarks As String = ""
        Public Sidetype As Integer
        Public Sidecode As Integer
        Public Packsize As Decimal
        Public Packcode As Integer
    End Class '  end of Object Class

    ''' <summary>
    ''' NoColumnName maps to "" in GetColumnName. The default paging sort in GetDataTable looks up
    ''' the member named Serial by name.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Itemcode
        Price
        Qty
        Qty2
        Remarks
        Sidetype
        Sidecode
        Packsize
        Packcode
        NoColumnName
    End Enum ' End Of Enum Columns

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Default Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' The getter returns the cached value when DataObj holds this Serial. Otherwise it loads
            ' the row, and that LoadItem call also fills the cache, so later reads for this Serial
            ' return this row. If LoadItem returns Nothing, CheckLoaded throws.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If

        End Get ' End of Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Itemcode) '  to assign column name

                ' Serial is an Integer, so writing it straight into the SQL can only produce a
                ' number literal. The new value travels as a parameter.
                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        ' Under a transaction the error is rethrown, carried by a new Exception,
                        ' before LogError runs, so it is not logged. Without a transaction it is
                        ' logged and rethrown.
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Itemcode") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' The cache is updated after a successful write, and also when UpdateDB is False.
            If UpdateInternalObj Then
                ' Only a cache that holds this Serial is changed. Otherwise it is left as it is, and
                ' the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Price(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Price
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Price
            End If

        End Get ' End of Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Price) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Price") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Price = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Qty(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty
            End If

        End Get ' End of Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Qty) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Qty") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Qty2(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty2
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty2
            End If

        End Get ' End of Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Qty2) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Qty2") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty2 = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' Same caching rule as Itemcode. A missing row yields "" here, not Nothing.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If

        End Get ' End of Get
        Set(ByVal Value As String)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Remarks) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Remarks") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Sidetype(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidetype
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidetype
            End If

        End Get ' End of Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Sidetype) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Sidetype") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidetype = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
            End If

        End Get ' End of Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Sidecode) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Sidecode") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sidecode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Packsize(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packsize
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packsize
            End If

        End Get ' End of Get
        Set(ByVal Value As Decimal)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Packsize) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Packsize") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packsize = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Load From ImItems.  for Updating Purpuse Only ( By default it is sync  with Database and
    ''' Sync with internal Object)
    ''' </summary>
    Public Property Packcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' Same caching rule as Itemcode: the cache is used only for its own Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packcode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packcode
            End If

        End Get ' End of Get
        Set(ByVal Value As Integer)
            If UpdateDB Then
                Dim tCol As String '  to save columnNAme in it 
                Dim z As New System.Text.StringBuilder("Update ImItems set ")
                tCol = GetColumnName(EnumColumns.Packcode) '  to assign column name

                z.Append("[").Append(tCol).Append("]=@").Append(tCol).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim myCn As SqlClient.SqlConnection = Nothing 'define SQLconnection
                Dim TransFlag As Boolean = False    'This Flag is used to follow up if i am using isolated connection or i am using transaction 
                If IsNothing(DBTrans) Then
                    myCn = New SqlClient.SqlConnection(ConStr) 'if i am using isolated connection
                Else
                    myCn = DBTrans.Connection                  'if i am using transaction
                    TransFlag = True
                End If
                Using cmdx As New SqlClient.SqlCommand(z.ToString, myCn)  '  cmdx to execute query

                    z = Nothing 'clean this field to Optimize Memoy 
                    cmdx.Parameters.AddWithValue("@" & tCol, Value) 'assign column name with its value after asssign them , let's Execute
                    Try
                        If TransFlag Then cmdx.Transaction = DBTrans 'if i am Using Transaction ---> sign command to transaction
                        If Not TransFlag Then myCn.Open()           'if i am using isolated connection open it

                        cmdx.ExecuteNonQuery()

                        If Not TransFlag Then myCn.Close()          'if i am using isolated connection i only and except closing
                    Catch ex As Exception
                        If TransFlag Then Throw New Exception(ex.Message, ex) 'if i am using Transaction THROW Exception to   rollback
                        LogError(ex, " ::ImItems.Packcode") 'to send this error in the mail
                        Throw
                    Finally
                        If Not TransFlag Then myCn.Dispose()        'if i am using isolated connection i only and except closing  
                    End Try
                End Using ' cmdx
            End If

            ' Not reached when the write failed.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packcode = Value
            End If
        End Set
    End Property

    ' it is used to get db string columns names
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        'here i check the name of col ... and i return the db string column to use it in the sql
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Itemcode : Return "Itemcode"
            Case EnumColumns.Price : Return "Price"
            Case EnumColumns.Qty : Return "Qty"
            Case EnumColumns.Qty2 : Return "Qty2"
            Case EnumColumns.Remarks : Return "Remarks"
            Case EnumColumns.Sidetype : Return "Sidetype"
            Case EnumColumns.Sidecode : Return "Sidecode"
            Case EnumColumns.Packsize : Return "Packsize"
            Case EnumColumns.Packcode : Return "Packcode"
            ' "" lets Getfilters treat NoColumnName as having no column text.
            Case EnumColumns.NoColumnName : Return ""
            ' Only reached by enum values without a case above. It returns the member name, or the
            ' number for an undefined value.
            Case Else : Return CType(Col, [Enum]).ToString()
        End Select
    End Function

    ''' <summary>
    ''' Returns "" when there is nothing to sort by, so callers can append it unconditionally.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim tsql As New System.Text.StringBuilder
        With tsql
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each z As SortColumn In SortCols
                        ' Example: Price descending then Qty gives " order by [Price] desc,[Qty]".
                        .Append("[").Append(GetColumnName(z.Column)).Append("]").Append(IIf(z.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' newid() yields a fresh value per row. After user columns it only orders rows
                ' that tie. Without sort columns the result is " order by newid() " with a
                ' trailing space.
                If tsql.Length > 0 Then .Append(",").Append("newid()") Else .Append(" order by newid() ")
            End If

        End With
        Return tsql.ToString
    End Function

    ''' <summary>
    ''' Builds the text appended after "where Serial&lt;&gt;0". Every value that is not Int,
    ''' ListOfInteger or No_DATA becomes a SqlParameter in PList, and the returned text refers to it
    ''' by name. A Nothing or empty Filters list returns "".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String

        Dim strCond As New System.Text.StringBuilder
        If Not IsNothing(Filters) Then
            With strCond
                Dim tFound As Boolean = True
                For Each tCR As Criteria In Filters
                    tFound = True
                    ' A disabled range skips the whole criterion, connector and brackets included,
                    ' so a bracket set on that criterion is not written either.
                    If tCR.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(tCR.KeyValue) Then  'Checking If walues in range then sure to have rangvalues class
                        tFound = (CType(tCR.KeyValue, RangeInfo)).Enable
                    End If
                    If tFound Then
                        ' The connector comes first, so a criterion that opens a bracket gives "
                        ' and (", and the bracket closes after the value of a later criterion.
                        ' Example: A(And_, OpenBracket) then B(OR_, CloseBracket) gives " and
                        ' (Itemcode…@f0 or Sidecode…@f1)", with the operator text taken from
                        ' GetOperation.
                        Select Case tCR.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector, so this criterion's text follows the
                            ' previous text directly.
                            Case EnumCondition_And_Or.Empty_ 'No Thing
                                    'here either is the last filter 
                                    'or next condition isnt supported
                        End Select
                        Select Case tCR.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                            Case Else
                        End Select
                        Select Case tCR.Operation
                            Case EnumOperation.Contains
                                ' Contains is written as a call: the operator text, "(", the
                                ' column, ", ", the value, then ")" further down.
                                .Append(GetOperation(tCR.Operation)).Append("(")
                            Case Else
                        End Select
                        Select Case tCR.ColName
                            ' NoColumnName writes no column, for criteria whose text is only the
                            ' operator and the value.
                            Case EnumColumns.NoColumnName 'No Thing
                            Case Else
                                .Append(GetColumnName(tCR.ColName)) 'even in case of byKey functon we will use this also
                        End Select
                        Select Case tCR.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                                'no operation
                            Case Else
                                .Append(GetOperation(tCR.Operation))
                        End Select
                        Select Case tCR.DataType
                            Case EnumDataType.Txt
                                'at slastttt any interger field within the datbase that will be search with txt
                                Select Case tCR.Operation 'in case of (contains) use different seach operation
                                    Case EnumOperation.Contains 'special characters are avoided
                                        ' Txt parameters come from AddFilterParameter, numbered
                                        ' by their place in PList, for example "@f0", so two
                                        ' Txt criteria on the same column get distinct names.
                                        ' Contains values pass through GetSearchQuery first.
                                        .Append(AddFilterParameter(PList, GetSearchQuery(tCR.KeyValue.ToString, tCR.ContainsType)))
                                    Case Else
                                        .Append(AddFilterParameter(PList, tCR.KeyValue.ToString))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' The text returned by GetSerialsStrFromList goes into the SQL as
                                ' is.
                                .Append(GetSerialsStrFromList(tCR.KeyValue))
                            Case EnumDataType.Int
                                ' Int values are written as literals. CInt throws on non-numeric
                                ' values and rounds fractions to the nearest even number, so 2.5
                                ' becomes 2. Enum values pass as their underlying number.
                                .Append(CInt(tCR.KeyValue))
                            Case EnumDataType.RangeValues
                                If tFound Then

                                    With CType(tCR.KeyValue, RangeInfo)
                                        ' Range bounds become two parameters joined by " And ",
                                        ' for example "@f0 And @f1".
                                        strCond.Append(AddFilterParameter(PList, .FromValue)).Append(" And ").Append(AddFilterParameter(PList, .ToValue))
                                    End With
                                End If
                            ' No_DATA writes no value, for operations that take none.
                            Case EnumDataType.No_DATA
                            Case Else 'NO thing 
                                ' A value of Nothing is sent as DBNull through AddFilterParameter.
                                .Append(AddFilterParameter(PList, tCR.KeyValue))
                        End Select
                        Select Case tCR.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                            Case Else
                        End Select
                        Select Case tCR.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                            Case Else
                        End Select
                    End If 'End If Of IFfound
                Next 'end For filter
            End With 'end With strCond
        End If
        Return strCond.ToString
    End Function

    Private Function AddFilterParameter(ByVal PList As List(Of SqlClient.SqlParameter), ByVal Value As Object) As String
        ' Names come from the list size, so the third parameter added is "@f2". Txt parameters are
        ' counted too, so generated names do not repeat within one query.
        Dim tName As String = "@f" & PList.Count
        ' Nothing is swapped for DBNull because a SqlParameter whose value is Nothing is not sent
        ' to the server.
        PList.Add(New SqlClient.SqlParameter(tName, If(Value, CObj(DBNull.Value))))
        Return tName
    End Function


    ''' <summary>
    ''' This fucntion is used to Breaking string to words to reduce time of searching
    ''' </summary>
    ''' <param name="Str">Send String (Only txt)</param>
    ''' <param name="ContainsType">Send operation or not = AND  / Else = OR</param>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Joins words with " And " or " Or " according to ContainsType; words inside double quotes
        ' are joined with " near " instead. Example: big "red apple" box with And_ gives big And
        ' "red near apple" And box.
        Dim strReturn As New Text.StringBuilder
        ' Splits on spaces, dropping the empty word that two spaces in a row would give.
        Dim tArrStr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries) 'here i break string to words by space cuz default separator = space
        Dim tCO As Integer = 0
        Dim FoundNearPattern As Boolean = False
        With strReturn
            For tCO = 0 To tArrStr.Length - 1
                If tCO <> 0 Then
                    If FoundNearPattern Then
                        ' A word that is only a quote mark neither gets nor causes a " near ".
                        If Not tArrStr(tCO - 1) = """" And Not tArrStr(tCO) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                            ' Any other ContainsType adds no separator, so the words run together.
                            Case Else
                        End Select
                    End If
                End If
                If (tArrStr(tCO).Length - tArrStr(tCO).Replace("""", "").Length) Mod 2 = 1 Then
                    ' A word with an odd number of quotes toggles the quoted state, so a word with
                    ' quotes on both sides neither opens nor closes a quoted run.
                    If FoundNearPattern Then FoundNearPattern = False Else FoundNearPattern = True
                End If
                strReturn.Append(tArrStr(tCO))
            Next
        End With
        Return strReturn.ToString
    End Function

    ''' <summary>
    ''' Removes noise words and extra spaces from a search text
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        'In order to search okay
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Remove noise words.
        Dim result As String = System.Text.RegularExpressions.Regex.Replace(s, pattern, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Strip extra spaces.
        result = System.Text.RegularExpressions.Regex.Replace(result, "\s+", " ")
        ' Trim leading and trailing spaces.
        Return result.Trim()
    End Function


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cache is dropped. Methods hold no connection between calls, so there is nothing
        ' else to release.
        If Not disposedValue Then
            DataObj = Nothing
        End If

        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

End Class
