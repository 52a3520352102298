Imports System.Text
Imports System.Text.RegularExpressions


''' <summary>
''' Each method either opens and disposes its own connection, or, given DBTrans, runs on that
''' transaction's connection and leaves commit, rollback and closing to the caller.
''' </summary>
Public Class Maingroups_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region "Variables"
    
    ''' <summary>
    ''' If you will add new column do not add it as last one add  it before 'NoColumnName'  
    ''' </summary>
    Public Enum EnumColumns
	''' <summary>
	''' AllColumns is the first member, value 0, so an EnumColumns left as Nothing means AllColumns.
	''' </summary>
	AllColumns
	Name
	Serial
	SalesAccountingCode
	PurchasesAccountingCode
	SalesReturnsAccountingCode
	PurchaseReturnsAccountingCode
	NoColumnName
	End Enum

    ''' <summary>
    ''' Error_ is returned only outside a caller's transaction; inside one, failures throw.
    ''' </summary>
    Public Enum EnumDeleteMaingroup
        Error_
        Success
    End Enum

    ''' <summary>
    ''' Cache behind the property getters. LoadItem fills it, the property setters update it when it
    ''' holds their Serial, and Dispose clears it.
    ''' </summary>
    Private DataObj As maingroupinfo = Nothing

    ''' <summary>
    ''' Seconds. Every command here uses it as CommandTimeout except those in the property setters.
    ''' </summary>
    Private TimeOut_ As Integer = 30

#End Region

#Region "Constructor"

    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub

#End Region

#Region "Load Item"

    ''' <param name="Serial"></param>
    ''' <param name="UpdateInternalObj">if you pass False so internal object will not be updated by this class' data</param>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As maingroupinfo
        ' Returns defaults (Name "", serial and codes 0) when no row has this serial, and Nothing
        ' when the query fails. NULL columns keep the defaults, so NULL and 0 read the same.
        Dim item As New maingroupinfo
        Using Con As New SqlClient.SqlConnection(ConStr)
            Using Cmd As New SqlClient.SqlCommand("select * from [Maingroups] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                Cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Cmd.CommandTimeout = Me.TimeOut
                    Con.Open()
                    Dim DataReader As SqlClient.SqlDataReader = Cmd.ExecuteReader()
                    'get result if it contain data
                    If DataReader.Read Then
                        item.Serial = Serial
                    If Not IsDBNull(DataReader(GetColumnName(EnumColumns.Name))) Then _
                    item.Name = DataReader(GetColumnName(EnumColumns.Name))
                    If Not IsDBNull(DataReader(GetColumnName(EnumColumns.SalesAccountingCode))) Then _
                    item.SalesAccountingCode = DataReader(GetColumnName(EnumColumns.SalesAccountingCode))
                    If Not IsDBNull(DataReader(GetColumnName(EnumColumns.PurchasesAccountingCode))) Then _
                    item.PurchasesAccountingCode = DataReader(GetColumnName(EnumColumns.PurchasesAccountingCode))
                    If Not IsDBNull(DataReader(GetColumnName(EnumColumns.SalesReturnsAccountingCode))) Then _
                    item.SalesReturnsAccountingCode = DataReader(GetColumnName(EnumColumns.SalesReturnsAccountingCode))
                    If Not IsDBNull(DataReader(GetColumnName(EnumColumns.PurchaseReturnsAccountingCode))) Then _
                    item.PurchaseReturnsAccountingCode = DataReader(GetColumnName(EnumColumns.PurchaseReturnsAccountingCode))
                    End If
                    DataReader.Close()
                    DataReader = Nothing
                    Con.Close()
                Catch ex As Exception
                    Me.LogError(ex, " :: Maingroups.LoadItem")
                    item = Nothing
                End Try
            End Using
        End Using

        ' The cache is replaced even by an empty or Nothing result. After a failed load, the
        ' property getters query the database again.
        If UpdateInternalObj Then
            DataObj = item
        End If

        Return item

    End Function
#End Region

#Region "Save Item"
    ''' <summary>
    ''' Serial 0 inserts a new group and returns its identity in the result. Any other value updates
    ''' that group.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal SalesAccountingCode As Integer, ByVal PurchasesAccountingCode As Integer, ByVal SalesReturnsAccountingCode As Integer, ByVal PurchaseReturnsAccountingCode As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult

        Dim Result As New SaveResult
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        ' With a caller's transaction, its connection is used and left open. Only a connection
        ' created here is opened and disposed by this method.
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If

        Dim Sql As New StringBuilder

        If Serial = 0 Then
            Sql.Append("Insert Into Maingroups ([").Append(GetColumnName(EnumColumns.Name)).Append("],[").Append(GetColumnName(EnumColumns.SalesAccountingCode)).Append("],[").Append(GetColumnName(EnumColumns.PurchasesAccountingCode)).Append("],[").Append(GetColumnName(EnumColumns.SalesReturnsAccountingCode)).Append("],[").Append(GetColumnName(EnumColumns.PurchaseReturnsAccountingCode)).Append("]) Values (@Name,@SalesAccountingCode,@PurchasesAccountingCode,@SalesReturnsAccountingCode,@PurchaseReturnsAccountingCode) set @newcode=@@identity")
        Else
            Sql.Append("UPDATE Maingroups SET [").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name,[").Append(GetColumnName(EnumColumns.SalesAccountingCode)).Append("]= @SalesAccountingCode,[").Append(GetColumnName(EnumColumns.PurchasesAccountingCode)).Append("]= @PurchasesAccountingCode,[").Append(GetColumnName(EnumColumns.SalesReturnsAccountingCode)).Append("]= @SalesReturnsAccountingCode,[").Append(GetColumnName(EnumColumns.PurchaseReturnsAccountingCode)).Append("]= @PurchaseReturnsAccountingCode where Serial=@Serial")
        End If

        Using Cmd As New SqlClient.SqlCommand(Sql.ToString, Con)
            Sql = Nothing

            Cmd.CommandType = CommandType.Text

            With Cmd.Parameters
            Cmd.CommandTimeout = Me.TimeOut
            ' Parameter names come from GetColumnName and must match the literal placeholders
            ' @Serial, @Name and so on in the SQL. @Serial is added for the insert as well, where
            ' it is not referenced.
            .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
            .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
            .AddWithValue("@" & GetColumnName(EnumColumns.SalesAccountingCode), SalesAccountingCode)
            .AddWithValue("@" & GetColumnName(EnumColumns.PurchasesAccountingCode), PurchasesAccountingCode)
            .AddWithValue("@" & GetColumnName(EnumColumns.SalesReturnsAccountingCode), SalesReturnsAccountingCode)
            .AddWithValue("@" & GetColumnName(EnumColumns.PurchaseReturnsAccountingCode), PurchaseReturnsAccountingCode)
            ' @newcode is declared for both statements, but only the insert sets it, from
            ' @@identity.
            .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output

            End With

            If IsTrans Then
                Cmd.Transaction = DBTrans
            End If

            Try
                If IsTrans = False Then Con.Open()
                Cmd.ExecuteNonQuery()
                ' Output parameters are filled only after execution. An update keeps the serial
                ' passed in.
                If Serial = 0 Then
                    Serial = Cmd.Parameters("@newcode").Value
                End If
                If IsTrans = False Then Con.Close()
                Result.Finish(Serial, SoftexDAO.Result.Success, "")

            Catch SqlExp As SqlClient.SqlException
                LogError(SqlExp, " ::Maingroups.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index and is reported as
                ' SavedBefore. Every failure result carries serial 0.
                If SqlExp.Number = 2601 Then
                    Result.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Result.Finish(0, SoftexDAO.Result.Error_, "")
                End If

            Catch ex As Exception
                LogError(ex, " ::Maingroups.SaveData")
                Result.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                If IsTrans = False Then
                    Con.Dispose()
                End If
            End Try
        End Using

        Return Result

    End Function

#End Region

#Region "Delete Item"
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As EnumDeleteMaingroup

        Dim Con As SqlClient.SqlConnection = Nothing
        Dim ReturnValue As EnumDeleteMaingroup
        Dim IsTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If

        Using Cmd As New SqlClient.SqlCommand("DELETE FROM Maingroups WHERE Serial=@Serial", Con)
            Cmd.CommandType = CommandType.Text

            With Cmd.Parameters
            Cmd.CommandTimeout = Me.TimeOut
            .AddWithValue("@Serial", Serial)
            End With

            Try
                If IsTrans Then
                    Cmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                ' Success means the statement ran, not that a row was removed. A serial with no
                ' row also gives Success.
                Cmd.ExecuteNonQuery()
                If IsTrans = False Then Con.Close()
                ReturnValue = EnumDeleteMaingroup.Success

            Catch ex As Exception
                LogError(ex, " ::Maingroups.DeleteItem")
                ' Inside a caller's transaction a failure is thrown as a bare Exception so the
                ' outer work rolls back. Error_ is returned only outside one.
                If IsTrans Then
                    Throw New Exception
                End If
                ReturnValue = EnumDeleteMaingroup.Error_
            Finally
                If IsTrans = False Then
                    Con.Dispose()
                End If
            End Try
        End Using

        Return ReturnValue

    End Function
    ''' <param name="Serials">List of Serials to delete</param>
    ''' <param name="DBTrans">if you are in a transaction, you have to pass transaction as a paramter in the function,when the function end she will not commit your transaction bcz the function work inside her transaction <br> if the function throw any exception then your parent transaction should rollback</br>so transaction have to commit or rollback in the parent process not inside this function </param>
    ''' <returns>returns true if success
    '''           <br> and returns false if failed and it rollback transaction if there is DBTrans parameter, but if transaction rollback inside this function then it will throw exception</br></returns>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean

        Dim Result As Boolean = False
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If

        Try
            If IsTrans = False Then
                Con.Open()
                ' DBTrans is ByRef, so a caller variable passed in as Nothing holds this method's
                ' own transaction during the call. It is set back to Nothing once committed or
                ' rolled back.
                DBTrans = Con.BeginTransaction()
            End If
            Dim val As Integer
            For Each val In Serials
                ' Inside a transaction DeleteItem throws rather than returning Error_. A failure
                ' on any one serial therefore ends the loop through the Catch below.
                If DeleteItem(val, DBTrans) <> EnumDeleteMaingroup.Success Then
                    Throw New Exception
                End If
            Next

            ' Reached with an empty list too, which commits an empty transaction and returns True.
            If IsTrans = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If
            Result = True

        Catch ex As Exception
            LogError(ex, " ::Maingroups.DeleteSomeItems")
            Result = False
            ' Inside a caller's transaction this throws instead of returning False, leaving commit
            ' or rollback to the caller.
            If IsTrans Then
                Throw New Exception
            Else
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Con.Dispose()
            End If
        End Try

        Return Result

    End Function
    ''' <param name="Filters">Multiple Criterias to be used in serach based on logic formula so if you pass filters where(Column1='Value1) AND (Column2='value2')  then you should pass <br>[[column=column1][value=value1][condition=AND][operation==]][column=column2][value=value2][condition=AND][operation==]]</br></param>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean

        Dim Result As Boolean = False

        Dim Cols As New List(Of EnumColumns), Serials As New List(Of Integer)

        Cols.Add(EnumColumns.Serial)

        Dim rows As DataRow

        ' The serials are selected first, inside the caller's transaction if one is given, and
        ' then deleted one at a time. With Filters Nothing or empty, every group whose serial is
        ' not 0 is selected and deleted.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each rows In Ds.Tables(0).Rows
            Serials.Add(rows(Me.GetColumnName(EnumColumns.Serial)))
        Next

        ' All deletes share one transaction. On failure outside a caller's transaction, every
        ' delete is rolled back.
        If DeleteSomeItems(Serials, DBTrans) Then
            Result = True
        End If

        Return Result

    End Function
#End Region

#Region "Get/Update data DataTable"

    ''' <summary>
    ''' Load Datatables(1 DataTable or More)
    ''' </summary>
    ''' <param name="Cols">Multiple Columns to Select [array of EnumColumns] <br>ex:Dim Cols As New List(Of EnumColumns) </br><br>Cols.Add(EnumColumns.Serial) </br><br>Cols.Add(EnumColumns.Name)  OR Cols.Add(EnumColumns.AllColumns)</br><br></br></param>
    ''' <param name="Filters">Multiple Criterias to be used in serach based on logic formula so if you pass filters where(Column1='Value1) AND (Column2='value2')  then you should pass <br>[[column=column1][value=value1][condition=AND][operation==]][column=column2][value=value2][condition=AND][operation==]]</br></param>
    ''' <param name="RowNumber">Range of records to be returned Class(should contain [row number from], [row number to])<br>if it param contain row numbers>0 then the return datatable will add   'Rownumber' column to the query results</br></param>
    ''' <param name="ResultsCount">Any Number Should be added if you need first TopNum of results  Acording to SortCols and RandomResults/if pass (-1) then this mean you need to filter number of results with [ ResultsCount =0 ]</param>
    ''' <param name="SortColumns">if you need to sort result rows(ascending,descending) then you need to pass columns to sort according to it  </param>
    ''' <param name="RandomResults">True: only if you need random results and if you pass it as true so sort by cols will be cancelled</param>
    ''' <param name="DBTrans">if you are in a transaction, you have to pass transaction as a paramter in the function,when the function end she will not commit your transaction bcz the function work inside her transaction <br> if the function throw any exception then your parent transaction should rollback</br>so transaction have to commit or rollback in the parent process not inside this function </param>
    ''' <returns>returns DataSet which contain DataTable(s)</returns>
    ''' <remarks>
    ''' if the Select returned multi select result so it will fill dataset with multi datatables 
    ''' </remarks>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As DataSet

        Dim Sql As New StringBuilder
        Dim Prms As New List(Of SqlClient.SqlParameter)

        Dim GetRowNumbers As Boolean = False

        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable = True Then
            GetRowNumbers = True
        End If

        With Sql
            If GetRowNumbers Then
                'CTE
                .Append("with tbl as (select ")
            Else
                .Append("select ")

                ' A ResultsCount of zero or less adds no top, so every matching row is returned.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            'Add the needed columns to select query
            For Each col As EnumColumns In Cols
                ' AllColumns is matched by name and selects "*".
                If col.ToString = "AllColumns" Then
                    .Append("*").Append(",")
                Else
                    .Append(Me.GetColumnName(col)).Append(",")
                End If

            Next

            If GetRowNumbers Then
                ' Row_number needs an ORDER BY, so the sort columns go inside OVER here, and the
                ' outer select gets none of its own.
                .Append("Row_number() over ( order by ")

                Dim OrderByAdded As Boolean = True

                'Sorting
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns " order by [col] desc,...", and that prefix is
                        ' stripped for use inside OVER. With RandomResults, newid() follows the
                        ' given columns.
                        .Append(GetSortQuery(SortColumns, RandomResults).Replace(" order by ", ""))
                    Else
                        OrderByAdded = False
                    End If
                Else
                    OrderByAdded = False
                End If
                'In the first search the results are not ordered so
                'use Serial--> next time it will try to sort according to the previous order
                If OrderByAdded = False Then
                    Dim aryAllCols() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To aryAllCols.Length - 1
                        'if serial column is exist in table add it  to row_number order by
                        If aryAllCols(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrderByAdded = True
                            Exit For
                        End If
                    Next
                    If OrderByAdded = False Then
                        .Append(Me.GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Removes the trailing comma left by the column loop. In the paging form that
                ' comma stays, because Row_number follows it.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 is the base condition that every filter is appended to. It also keeps any
            ' row with serial 0 out of every result.
            .Append(" From [maingroups] where ").Append(Me.GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            'Filters the if Requested
            .Append(Getfilters(Filters, Prms))

            'GroupBy Cols
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each col As EnumColumns In GroupBy
                    .Append(Me.GetColumnName(col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If GetRowNumbers = False Then 'Sort by here if we are not looking for row numbers (we've already sorted above)
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' When paging, the text becomes the CTE tbl followed by two statements: the
                ' requested page, then a second copy of the CTE that counts every filtered row.
                ' The DataSet therefore gets table d0 with the page and table d1 with a single
                ' RowsCount row.
                .Append(")select ")
                ' SqlText holds everything from "with tbl as (" up to and including ")select ".
                ' Appending " count(*) as RowsCount from tbl" to it repeats the same columns,
                ' filters and grouping for the count.
                Dim SqlText As String = .ToString
                ' Here top applies after the row-number range, so it can only shorten the page.
                ' The count in d1 does not use it.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable = True Then
                    ' Both bounds are inclusive and apply to RowNumber. FromValue 11 and ToValue
                    ' 20 return rows 11 to 20, which is the second page of ten.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(SqlText).Append(" count(*) as RowsCount from tbl")
                SqlText = Nothing
            End If
        End With

        Dim DSet As New DataSet("D")

        Dim Con As SqlClient.SqlConnection = Nothing

        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If

        Using Cmd As New SqlClient.SqlCommand(Sql.ToString, Con)
            Sql = Nothing
            Cmd.CommandTimeout = Me.TimeOut

            'Adding the needed paramters to the commands
            If Prms.Count > 0 Then
                Dim p As SqlClient.SqlParameter
                For Each p In Prms
                    Cmd.Parameters.Add(p)
                Next
                ' These parameters were made by Getfilters for this command alone, since a
                ' SqlParameter can belong to only one command's collection.
                Prms.Clear()
            End If
            Prms = Nothing
            
            'In case of that you send command in a transactions
			If Not IsNothing(DBTrans) Then Cmd.Transaction=DBTrans 

            Using DBAdapter As New SqlClient.SqlDataAdapter(Cmd)
                'In case of NO data returned this method will fill the DataSet with 1 table with 0 rows
                Try
                    DBAdapter.Fill(DSet)
                    Dim i As Integer
                    'Filling the table names with a specific name
                    For i = 0 To DSet.Tables.Count - 1
                        ' Tables are renamed d0, d1 and so on, in result order.
                        DSet.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    Me.LogError(ex, " ::Maingroups.GetDataTable")
                    ' Inside a caller's transaction the failure is rethrown so the caller can roll
                    ' back. Otherwise it is only logged, and the DataSet is returned as filled so
                    ' far, possibly with no table.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using

        Return DSet

    End Function

#Region "Update DataTables"

    ''' <param name="Tablex">the datatble you are updating rowstate should be [old rowstate][New rowstate]<br>(DataRowState.Unchanged, DataRowState.Modified)  <br>if row you want to add then rowstate should be DataRowState.Added [old][new]</br><br>if row u want to remove or delete then you have to change the rowstate to  DataRowState.Deleted   [noupdate]</br></br></param>
    ''' <param name="Columns">Columns you want to update their values accoring to the datatable data  </param>
    ''' <param name="PrimaryColumn">the identical column in the datatable</param>
    ''' <param name="DBTrans">if you are in a transaction, you have to pass transaction as a paramter in the function,when the function end she will not commit your transaction bcz the function work inside her transaction <br> if the function throw any exception then your parent transaction should rollback</br>so transaction have to commit or rollback in the parent process not inside this function </param>
    ''' <returns>returns true if success
    '''           <br> and returns false if failed and it rollback transaction if there is DBTrans parameter, but if transaction rollback inside this function then it will throw exception</br></returns>
    Public Function UpdateDataTbl(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean

        ' The insert and update texts are built once from Columns and reused for every row.
        ' PrimaryColumn appears only in the update's where clause. Unchanged rows are skipped.
        Dim bolResult As Boolean
        Dim sqlInsert As New StringBuilder("Insert Into Maingroups (")
        Dim sqlUpdate As New StringBuilder("Update Maingroups set ")
        Dim ColsNames As New StringBuilder

        Dim Col As EnumColumns
        For Each Col In Columns

            sqlInsert.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")

            'this will be only for insertion
            If ColsNames.Length <> 0 Then ColsNames.Append(",")
            ColsNames.Append("@").Append(GetColumnName(Col))

            'this will be only for update
            sqlUpdate.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next

        sqlInsert.Remove(sqlInsert.Length - 1, 1)
        sqlInsert.Append(") values (").Append(ColsNames.ToString).Append("); set @newcode=@@identity")
        ColsNames = Nothing
        sqlUpdate.Remove(sqlUpdate.Length - 1, 1)
        sqlUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Con As SqlClient.SqlConnection = Nothing
        Dim IsTrans As Boolean = False
        'check if there is a transaction then set the sqlcon to the tran.connection
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If

        Using Cmd As New SqlClient.SqlCommand("", Con)

            Try
                If IsTrans = False Then
                    Con.Open()
                    ' Without a caller's transaction, all rows are written in one transaction
                    ' opened here, so a failing row rolls back every earlier row.
                    DBTrans = Con.BeginTransaction()
                End If

                Cmd.Transaction = DBTrans
                For Each row As DataRow In Tablex.Rows

                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then
                                Cmd.CommandText = sqlInsert.ToString
                            Else
                                Cmd.CommandText = sqlUpdate.ToString
                            End If

                            With Cmd.Parameters
                                Cmd.CommandTimeout = Me.TimeOut
                                ' The same command serves every row, so the previous row's
                                ' parameters are cleared first.
                                .Clear()
                                For Each col In Columns
                                    'getting values that will be used in updating both in insertion and update
                                    .AddWithValue("@" & GetColumnName(col), row(GetColumnName(col)))
                                Next
                                If row.RowState = DataRowState.Added Then
                                    'for insertion the @Newcode is to get new serial
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), row(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            Cmd.ExecuteNonQuery()

                            If row.RowState = DataRowState.Added Then
                                ' The new identity is written to the row's Serial column, not to
                                ' PrimaryColumn. The table needs a Serial column whenever it has
                                ' Added rows.
                                row(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted

                            ' A deleted row's current values can no longer be read, so the
                            ' original value of Serial is used, which DeleteItem matches.
                            Me.DeleteItem(row.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)

                    End Select
                Next

                If IsTrans = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If

                bolResult = True

            Catch ex As Exception
                LogError(ex, " ::Maingroups.UpdateDataTbl")
                bolResult = False
                'if you are in a transaction then rollback your main tran
                If IsTrans = True Then
                    ' Inside a caller's transaction a failure is thrown instead of returning
                    ' False.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Con.Dispose()
                End If
            End Try
        End Using

        Return bolResult

    End Function
#End Region

#Region "Update Data"
    ''' <param name="Columns">List of Columns to be updated and its value [ex.(Column,"Any Value")]</param>
    ''' <param name="Filters">Multiple Criterias to be used in serach based on logic formula so if you pass filters where(Column1='Value1) AND (Column2='value2')  then you should pass <br>[[column=column1][value=value1][condition=AND][operation==]][column=column2][value=value2][condition=AND][operation==]]</br></param>
    ''' <param name="DBTrans">if you are in a transaction, you have to pass transaction as a paramter in the function,when the function end she will not commit your transaction bcz the function work inside her transaction <br> if the function throw any exception then your parent transaction should rollback</br>so transaction have to commit or rollback in the parent process not inside this function</param>
    ''' <returns>returns true if success
    '''           <br> and returns false if failed</br></returns>
    Public Function UpdateData(ByVal Columns As List(Of ColumnsData), ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        
        Dim sql As New StringBuilder("Update Maingroups set ")
        Dim Prms As New List(Of SqlClient.SqlParameter)
        With sql
            Dim column As ColumnsData

            For Each column In Columns
                ' Value parameters get the suffix Value so they cannot clash with filter
                ' parameters named by Getfilters. A filter on Name uses @Name, while the new name
                ' goes in @NameValue.
                .Append(GetColumnName(column.Column)).Append("=@").Append(GetColumnName(column.Column)).Append("Value,")
            Next
            ' Columns needs at least one entry; this removes the comma after the last assignment.
            .Remove(sql.Length - 1, 1)
            ' As in GetDataTable, filters follow the base condition Serial<>0. With no filters,
            ' every group with a nonzero serial is updated.
            .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")


            .Append(Getfilters(Filters, Prms))
        End With
        
        Dim Con As SqlClient.SqlConnection = Nothing
        Dim IsTrans As Boolean = False

        
        If IsNothing(DBTrans) Then
            Con = New SqlClient.SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If

        Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
            sql = Nothing
            Cmd.CommandTimeout = Me.TimeOut

            'Adding the needed paramters to the commands
            If Prms.Count > 0 Then
                Dim p As SqlClient.SqlParameter
                For Each p In Prms
                    Cmd.Parameters.Add(p)
                Next
                Prms.Clear()
            End If

            Prms = Nothing

            With Cmd.Parameters
                Dim column As ColumnsData
                For Each column In Columns
                    .AddWithValue("@" & GetColumnName(column.Column) & "Value", column.Value)
                Next
            End With

            If IsTrans Then
            Cmd.Transaction = DBTrans
            End If

            ' Unlike the delete and property methods, a failure here returns False even inside a
            ' caller's transaction. The caller must check the result before committing.
            Try
                If IsTrans = False Then Con.Open()
                Cmd.ExecuteNonQuery()
                If IsTrans = False Then Con.Close()
                ' Finally still runs after Return, so a connection created here is disposed on
                ' both paths.
                Return True

            Catch ex As Exception
                LogError(ex, " ::Maingroups.UpdateData")
                Return False

            Finally
                If IsTrans = False Then
                    Con.Dispose()
                End If

            End Try
        End Using

    End Function
#End Region

#End Region

#Region "Get Data Object"
    ''' <summary>
    ''' It will return List of maingroupinfo object
    ''' </summary>
    ''' <param name="Filters">Multiple Criterias to be used in serach based on logic formula so if you pass filters where(Column1='Value1) AND (Column2='value2')  then you should pass <br>[[column=column1][value=value1][condition=AND][operation==]][column=column2][value=value2][condition=AND][operation==]]</br></param>
    ''' <param name="RowNumber">Range of records to be returned Class(should contain [row number from], [row number to])<br>if it param contain row numbers>0 then the return datatable will add   'Rownumber' column to the query results</br></param>
    ''' <param name="ResultsCount">Any Number Should be added if you need first TopNum of results  Acording to SortCols and RandomResults/if pass (-1) then this mean you need to filter number of results with [ ResultsCount =0 ]</param>
    ''' <param name="SortColumns">if you need to sort result rows(ascending,descending) then you need to pass columns to sort according to it  </param>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of maingroupinfo)
        ' Each field is filled only when its own column is listed in Cols; other fields keep their
        ' defaults. Order is never random and no transaction is used. Returns an empty list when
        ' nothing matches and Nothing when the query fails.
        Dim Lst As New List(Of maingroupinfo)

        Try
            Dim dr As DataRow

            For Each dr In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim item As New maingroupinfo
                Dim col As EnumColumns
                    For Each col In Cols
                        Select Case col
                            Case EnumColumns.Name
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.Name = dr(GetColumnName(col))
                                    End If
                            Case EnumColumns.Serial
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.Serial = dr(GetColumnName(col))
                                    End If
                        Case EnumColumns.SalesAccountingCode
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.SalesAccountingCode = dr(GetColumnName(col))
                                    End If
                        Case EnumColumns.PurchasesAccountingCode
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.PurchasesAccountingCode = dr(GetColumnName(col))
                                    End If
                        Case EnumColumns.SalesReturnsAccountingCode
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.SalesReturnsAccountingCode = dr(GetColumnName(col))
                                    End If
                        Case EnumColumns.PurchaseReturnsAccountingCode
                                    If Not IsDBNull(dr(GetColumnName(col))) Then
                                        item.PurchaseReturnsAccountingCode = dr(GetColumnName(col))
                                    End If
                        End Select
                    Next
                Lst.Add(item)
            Next

        Catch ex As Exception
            Me.LogError(ex, " :: Maingroups.GetListDataObj")
            Lst = Nothing
        End Try

        Return Lst

    End Function
    ''' <summary>
    ''' Get maingroupinfo object
    ''' </summary>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal SalesAccountingCode As Integer, ByVal PurchasesAccountingCode As Integer, ByVal SalesReturnsAccountingCode As Integer, ByVal PurchaseReturnsAccountingCode As Integer) As maingroupinfo
        ' Builds the object in memory only; nothing is read or written.
        Dim obj As New maingroupinfo
        With obj
        .Name = Name
        .Serial = Serial
        .SalesAccountingCode = SalesAccountingCode
        .PurchasesAccountingCode = PurchasesAccountingCode
        .SalesReturnsAccountingCode = SalesReturnsAccountingCode
        .PurchaseReturnsAccountingCode = PurchaseReturnsAccountingCode
        End With
        Return obj
    End Function
#End Region

#Region "Properties"
    Public Property TimeOut() As Integer
        Get
            Return TimeOut_
        End Get
        Set(ByVal value As Integer)
            ' Zero or a negative value resets to 30 seconds. ADO.NET treats a CommandTimeout of 0
            ' as no limit.
            If value <= 0 Then
                TimeOut_ = 30
            Else
                TimeOut_ = value
            End If
        End Set
    End Property

    Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' When DataObj holds the Serial passed in, set by LoadItem, every getter returns
            ' the cached value. Otherwise the row of that Serial is loaded.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim Col As String
                Dim sql As New StringBuilder("Update Maingroups set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                Col = GetColumnName(EnumColumns.Name)
                ' Serial is an Integer, so it goes into the SQL as a plain number; the new value
                ' goes through a parameter.
                sql.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If

                Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col, value)

                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If IsTrans = False Then Con.Close()

                    Catch ex As Exception
                        ' Inside a caller's transaction the error is rethrown inside a new
                        ' Exception, not logged. Outside one, it is logged and rethrown.
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Maingroups.Name")
                            Throw
                        End If

                    Finally
                        If IsTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If

            ' A failed database write above throws, so the cached value changes only after a
            ' successful one or when UpdateDB is False.
            If UpdateInternalObj Then
                ' The cache takes the value only when it holds this Serial; otherwise it is left
                ' as it is and the next getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property

    Public Property SalesAccountingCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.SalesAccountingCode
            Return CheckLoaded(LoadItem(Serial), Serial).SalesAccountingCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String
                Dim sql As New StringBuilder("Update Maingroups set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                Col = GetColumnName(EnumColumns.SalesAccountingCode)
                sql.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If

                Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col, value)

                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If IsTrans = False Then Con.Close()

                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Maingroups.SalesAccountingCode")
                            Throw
                        End If

                    Finally
                        If IsTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SalesAccountingCode = value
            End If
        End Set
    End Property

    Public Property PurchasesAccountingCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.PurchasesAccountingCode
            Return CheckLoaded(LoadItem(Serial), Serial).PurchasesAccountingCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String
                Dim sql As New StringBuilder("Update Maingroups set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                Col = GetColumnName(EnumColumns.PurchasesAccountingCode)
                sql.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If

                Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col, value)

                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If IsTrans = False Then Con.Close()

                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Maingroups.PurchasesAccountingCode")
                            Throw
                        End If

                    Finally
                        If IsTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.PurchasesAccountingCode = value
            End If
        End Set
    End Property

    Public Property SalesReturnsAccountingCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.SalesReturnsAccountingCode
            Return CheckLoaded(LoadItem(Serial), Serial).SalesReturnsAccountingCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String
                Dim sql As New StringBuilder("Update Maingroups set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                Col = GetColumnName(EnumColumns.SalesReturnsAccountingCode)
                sql.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If

                Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col, value)

                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If IsTrans = False Then Con.Close()

                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Maingroups.SalesReturnsAccountingCode")
                            Throw
                        End If

                    Finally
                        If IsTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.SalesReturnsAccountingCode = value
            End If
        End Set
    End Property

    Public Property PurchaseReturnsAccountingCode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.PurchaseReturnsAccountingCode
            Return CheckLoaded(LoadItem(Serial), Serial).PurchaseReturnsAccountingCode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim Col As String
                Dim sql As New StringBuilder("Update Maingroups set ")
                Dim Con As SqlClient.SqlConnection = Nothing
                Col = GetColumnName(EnumColumns.PurchaseReturnsAccountingCode)
                sql.Append("[").Append(Col).Append("]=@").Append(Col).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlClient.SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If

                Using Cmd As New SqlClient.SqlCommand(sql.ToString, Con)
                    sql = Nothing
                    Cmd.Parameters.AddWithValue("@" & Col, value)

                    Try
                        If IsTrans Then
                            Cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Cmd.ExecuteNonQuery()
                        If IsTrans = False Then Con.Close()

                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Maingroups.PurchaseReturnsAccountingCode")
                            Throw
                        End If

                    Finally
                        If IsTrans = False Then Con.Dispose()
                    End Try
                End Using
            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.PurchaseReturnsAccountingCode = value
            End If
        End Set
    End Property

#End Region

#Region "Useful functions"
    ''' <summary>
    ''' AllColumns and NoColumnName map to "". Callers handle them by name or skip them.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
		    Case EnumColumns.Name
			    Return "Name"
		    Case EnumColumns.Serial
			    Return "Serial"
		    Case EnumColumns.SalesAccountingCode
			    Return "SalesAccountingCode"
		    Case EnumColumns.PurchasesAccountingCode
			    Return "PurchasesAccountingCode"
		    Case EnumColumns.SalesReturnsAccountingCode
			    Return "SalesReturnsAccountingCode"
		    Case EnumColumns.PurchaseReturnsAccountingCode
			    Return "PurchaseReturnsAccountingCode"
		    Case EnumColumns.NoColumnName
			    Return ""
		    Case EnumColumns.AllColumns
			    Return ""
			' Any other value returns its enum name, so a member named exactly like its column
			' works without a case here.
			Case Else
                Return Col.ToString
        End Select
    End Function

    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        ' Returns "" when there are no sort columns and no random order. Name descending then
        ' Serial gives " order by [Name] desc,[Serial]". With RandomResults, ",newid()" follows,
        ' so newid() only breaks ties.
        Dim SortQuery As New StringBuilder
        With SortQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                Dim col As SortColumn
                For Each col In SortCols
                    .Append("[").Append(GetColumnName(col.Column)).Append("]").Append(IIf(col.IsDesc = True, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults = True Then
                If SortQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' With no sort columns, random order stands alone.
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SortQuery.ToString
    End Function

    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlClient.SqlParameter)) As String
        ' Each enabled filter writes, in order: its connector, an optional "(", then the column,
        ' operation and value, then an optional ")". For Contains the operation text comes first,
        ' giving op(column, value). Filters Nothing returns "".
        Dim sqlFilters As New StringBuilder
        If Not IsNothing(Filters) Then
            Dim ParamsNames As New List(Of String)
            Dim ParamName As String = ""
            With sqlFilters
                Dim fltr As Criteria
                Dim DoThis As Boolean = True

                For Each fltr In Filters
                    'check if the filter (like price between) have to be enabled for searching)
                    DoThis = True
                    ' A range filter whose RangeInfo is not enabled is skipped whole, including
                    ' its connector and brackets. Brackets opened or closed on such a filter drop
                    ' out with it.
                    If fltr.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(fltr.KeyValue) Then
                        DoThis = CType(fltr.KeyValue, RangeInfo).Enable
                    End If
                    If DoThis = True Then
                        ' The base condition always precedes the first filter, so each filter
                        ' needs And_ or OR_. Empty_ writes no connector.
                        Select Case fltr.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select fltr.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case fltr.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(fltr.Operation)).Append("(")
                        End Select

                        Select fltr.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(fltr.ColName))
                        End Select

                        Select Case fltr.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(fltr.Operation))
                        End Select

                        Select Case fltr.DataType
                            Case EnumDataType.Txt
                                ' Text values go in as parameters named after the column, so a
                                ' second filter on Name gets Name1.
                                ParamName = Me.GetSqlParameterName(ParamsNames, Me.GetColumnName(fltr.ColName))
                                Select Case fltr.Operation
                                    Case EnumOperation.Contains
                                        ' For Contains, the text is first turned into a search
                                        ' condition by GetSearchQuery.
                                        PList.Add(New SqlClient.SqlParameter("@" & ParamName, GetSearchQuery(fltr.KeyValue.ToString, fltr.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlClient.SqlParameter("@" & ParamName, fltr.KeyValue.ToString))
                                End Select
                                If fltr.Operation = EnumOperation.Like_ Then .Append("'%'+@").Append(ParamName).Append("+'%'") Else .Append("@").Append(ParamName)
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CType(fltr.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' DBNull writes the SQL literal null in place of a number.
                                If IsDBNull(fltr.KeyValue) Then
                                    .Append("null")
                                Else
                                    .Append(CType(fltr.KeyValue, Integer))
                                End If
                            Case EnumDataType.RangeValues
                                If DoThis = True Then
                                    With CType(fltr.KeyValue, RangeInfo)
                                        ' A range writes its two bounds as parameters, e.g. "@Name And @Name1".
                                        PList.Add(New SqlClient.SqlParameter("@" & Me.GetSqlParameterName(ParamsNames, Me.GetColumnName(fltr.ColName)), .FromValue))
                                        PList.Add(New SqlClient.SqlParameter("@" & Me.GetSqlParameterName(ParamsNames, Me.GetColumnName(fltr.ColName)), .ToValue))
                                        sqlFilters.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ParamName = Me.GetSqlParameterName(ParamsNames, Me.GetColumnName(fltr.ColName))
                                PList.Add(New SqlClient.SqlParameter("@" & ParamName, fltr.KeyValue))
                                .Append("@").Append(ParamName)
                        End Select

                        Select Case fltr.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case fltr.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If
                Next
            End With
            ParamsNames = Nothing
        End If
        Return sqlFilters.ToString
    End Function

    ''' <summary>
    ''' Appends "1" until the name is unused, then records it. With Name taken, the next is Name1,
    ''' then Name11. The list is added to, so one list must be shared across a whole query.
    ''' </summary>
    Public Function GetSqlParameterName(ByRef ParamsNames As List(Of String), ByVal ColName As String) As String

        Dim ParamName As String = ColName

        If ParamsNames.Contains(ColName) = True Then
            ParamName = GetSqlParameterName(ParamsNames, ColName & "1")
        Else
            ParamsNames.Add(ColName)
        End If

        Return ParamName

    End Function

    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Splits on spaces, dropping empty words, and joins the words with And or Or, by
        ' ContainsType. A word holding an odd number of double quotes switches near mode on or
        ' off, so the words of a quoted phrase are joined with near. With And_, red "big box" car
        ' gives red And "big near box" And car.
        Dim SearchQuery As New StringBuilder
        Dim ary() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim UseNear As Boolean = False
        With SearchQuery
            For i = 0 To ary.Length - 1
                If i <> 0 Then
                    If UseNear = True Then
                        ' No near is placed next to a token that is a bare double quote.
                        If Not (ary(i - 1) = """" Or ary(i) = """") Then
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
                ' The toggle comes after this word's connector was written. So the word that opens
                ' a quote is still joined with And or Or, and the word that closes it is joined
                ' with near.
                If (ary(i).Length - ary(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If UseNear = True Then
                        UseNear = False
                    Else
                        UseNear = True
                    End If
                End If
                .Append(ary(i))
            Next
        End With
        Return SearchQuery.ToString
    End Function

    Public Function StripNoiseWords(ByVal s As String) As String
        ' Each listed word is replaced by one space, ignoring case, together with one optional
        ' space on either side. The \b anchors keep this to whole words. Runs of whitespace then
        ' collapse and the ends are trimmed, so "The red box" gives "red box".
        Dim pattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim str As String = Regex.Replace(s, pattern, " ", RegexOptions.IgnoreCase)
        str = Regex.Replace(str, "\s+", " ")
        Return str.Trim
    End Function

#End Region

#Region "Structures"
    ''' <summary>
    ''' One row held in memory. Unset fields are Name "" and 0.
    ''' </summary>
    Public Class maingroupinfo
	Public Name As String=""
	Public Serial As Integer
	Public SalesAccountingCode As Integer
	Public PurchasesAccountingCode As Integer
	Public SalesReturnsAccountingCode As Integer
	Public PurchaseReturnsAccountingCode As Integer
    End Class

    Public Class Criteria

		''' <summary>
		''' Enum fields left as Nothing take the first member, so ColName defaults to AllColumns.
		''' </summary>
		Public ColName As EnumColumns = Nothing

        Public DataType As EnumDataType = Nothing
        Public KeyValue As New Object

        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Used only by Contains filters, as the connector GetSearchQuery puts between words.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub

        ''' <summary>
        ''' Defaults to an And_ connector, no brackets, and And_ between search words.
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

    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' One column and the value UpdateData sets it to.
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

#End Region


#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' No connection is kept between calls, so disposing only drops the cached group.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub

#End Region

End Class
