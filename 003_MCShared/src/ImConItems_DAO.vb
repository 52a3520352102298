Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine2013

''' <summary>
''' Data access for table [ImConItems]. Every call without a transaction opens and closes its own
''' connection. DataObj caches a single record for the whole instance, which the per-column
''' properties read and write.
''' </summary>
Public Class ImConItems_DAO
    Inherits SoftexDAO
    Implements IDisposable


    ''' <summary>Columns of table [ImConItems]</summary>
    ''' <remarks></remarks>
    Enum EnumColumns
        Serial
        Itemcode
        Qty
        Packsize
        Packcode
        Weight
        Volume
        Remarks
        Servernow
        Scode
        Lc
        Container
        ''' <summary>
        ''' Used by Getfilters for criteria that emit no column text.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>Criteria Class</summary>
    ''' <remarks></remarks>
    Class Criteria
        ''' <summary>
        ''' Nothing on an enum field is its zero value, so an empty Criteria starts with the first
        ''' member of each enum.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or '0 and  , 1 or

        ''' <summary>Create Empty Criteria</summary>
        ''' <remarks></remarks>
        Public Sub New()
        End Sub

        ''' <summary>Create Parameters of Select Command of table [ImConItems]</summary>
        ''' <param name="Column">Column to be search on.</param>
        ''' <param name="DataType_">KeyValue Datatype.</param>
        ''' <param name="Value">Value to be search based on.</param>
        ''' <param name="Operation_">Operation.</param>
        ''' <param name="CondType">And_, OR_ or Empty_ condition.</param>
        ''' <param name="ConditionPosition">OpenBracket, CloseBracket or NoBrackets.</param>
        ''' <param name="ContainsSearchType">And_ to find all words in search string, Or_ to find any word in search string.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object,
                       ByVal Operation_ As EnumOperation, Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
                       Optional ByVal ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
                       Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            ' CondType defaults to And_ because the generated WHERE always already holds
            ' "Serial<>0".
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class

    ''' <summary>Sort Class</summary>
    ''' <remarks></remarks>
    Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        ''' <summary>Create Sort object</summary>
        ''' <param name="Col">Column of table [ImConItems].</param>
        ''' <param name="IsDescending">Default is False.</param>
        ''' <remarks></remarks>
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>Object Class</summary>
    ''' <remarks></remarks>
    Public Class ImConItemInfo
        ''' <summary>
        ''' Fields stay at their type defaults when a column is NULL or was not selected.
        ''' </summary>
        Public Serial As Integer
        Public Itemcode As Integer
        Public Qty As Decimal
        Public Packsize As Decimal
        Public Packcode As Integer
        Public Weight As Decimal
        Public Volume As Decimal
        Public Remarks As String = ""
        Public Servernow As DateTime
        Public Scode As Integer
        Public Lc As Integer
        Public Container As Integer
    End Class

    ''' <summary>
    ''' One cached record for the whole instance, not one per Serial. LoadItem fills it, the
    ''' property setters change it, and Dispose clears it. Every property getter reads it first.
    ''' </summary>
    Private DataObj As ImConItemInfo = Nothing

    ''' <summary>Constructor function Of Class</summary>
    ''' <param name="_ConStr">Connection String.</param>
    ''' <param name="_DBName">Database Name.</param>
    ''' <remarks></remarks>
    Public Sub New(_ConStr As String, _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>Load table [ImConItems] Data</summary>
    ''' <param name="Serial">Identity Of Item in table.</param>
    ''' <param name="UpdateInternalObj">Update Class Object or Not.</param>
    ''' <returns>Item Values</returns>
    ''' <remarks></remarks>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ImConItemInfo
        ' If no row is found, the object keeps its defaults (Serial 0, zeros, empty Remarks,
        ' DateTime.MinValue) and is still returned.
        Dim ObjReturnd As New ImConItemInfo()

        Using Con As New SqlConnection(ConStr)
            Using DRcommand As New SqlCommand("select * from [ImConItems] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                DRcommand.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim myReader As SqlDataReader = DRcommand.ExecuteReader()

                    If myReader.Read Then 'Found
                        ' Serial is taken from the argument, and only when a row was found.
                        ObjReturnd.Serial = Serial
                        ' NULL columns are skipped and keep their defaults. A column missing from
                        ' the row throws, and the catch below then returns Nothing.
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Itemcode))) Then ObjReturnd.Itemcode = myReader.Item(GetColumnName(EnumColumns.Itemcode))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Qty))) Then ObjReturnd.Qty = myReader.Item(GetColumnName(EnumColumns.Qty))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Packsize))) Then ObjReturnd.Packsize = myReader.Item(GetColumnName(EnumColumns.Packsize))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Packcode))) Then ObjReturnd.Packcode = myReader.Item(GetColumnName(EnumColumns.Packcode))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Weight))) Then ObjReturnd.Weight = myReader.Item(GetColumnName(EnumColumns.Weight))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Volume))) Then ObjReturnd.Volume = myReader.Item(GetColumnName(EnumColumns.Volume))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Remarks))) Then ObjReturnd.Remarks = myReader.Item(GetColumnName(EnumColumns.Remarks))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Servernow))) Then ObjReturnd.Servernow = myReader.Item(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Scode))) Then ObjReturnd.Scode = myReader.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Lc))) Then ObjReturnd.Lc = myReader.Item(GetColumnName(EnumColumns.Lc))
                        If Not IsDBNull(myReader.Item(GetColumnName(EnumColumns.Container))) Then ObjReturnd.Container = myReader.Item(GetColumnName(EnumColumns.Container))

                    End If
                    myReader.Close()
                    myReader = Nothing
                    Con.Close()

                Catch ex As Exception
                    LogError(ex, " :: ImConItems.LoadItem")
                    ' On any failure Nothing is returned. With UpdateInternalObj it also replaces
                    ' the cached record.
                    ObjReturnd = Nothing
                End Try
            End Using
        End Using
        ' Runs whether or not a row was found or the read failed, so the cache can become an empty
        ' object or Nothing.
        If UpdateInternalObj Then
            DataObj = ObjReturnd
        End If
        Return ObjReturnd
    End Function

    ''' <summary>Saving Data in table [ImConItems]</summary>
    ''' <param name="Serial">Identity Of Item in table.</param>
    ''' <param name="Itemcode">Save new value.</param>
    ''' <param name="Qty">Save new value.</param>
    ''' <param name="Packsize">Save new value.</param>
    ''' <param name="Packcode">Save new value.</param>
    ''' <param name="Weight">Save new value.</param>
    ''' <param name="Volume">Save new value.</param>
    ''' <param name="Remarks">Save new value.</param>
    ''' <param name="Scode">Save new value.</param>
    ''' <param name="Lc">Save new value.</param>
    ''' <param name="Container">Save new value.</param>
    ''' <param name="DBTrans">Save into Transaction [If Nothing , not save with Transaction].</param>
    ''' <returns>SaveDataResult.</returns>
    ''' <remarks></remarks>
    Public Function SaveData(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Qty As Decimal, ByVal Packsize As Decimal, ByVal Packcode As Integer, ByVal Weight As Decimal, ByVal Volume As Decimal, ByVal Remarks As String, ByVal Scode As Integer, ByVal Lc As Integer, ByVal Container As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult
        Dim Con As SqlConnection = Nothing
        Dim WithTrans As Boolean = False
        ' With a transaction, the caller's connection is used as it is. It must already be open,
        ' and this method never opens, closes or disposes it.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            WithTrans = True
        End If

        ' AddImConItem takes a parameter for each column except Servernow, named after the column.
        ' It returns the new identity through @newcode.
        Using cmd As New SqlCommand("AddImConItem", Con)
            cmd.CommandType = CommandType.StoredProcedure
            With cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode), Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty), Qty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packsize), Packsize)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packcode), Packcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Weight), Weight)
                .AddWithValue("@" & GetColumnName(EnumColumns.Volume), Volume)
                .AddWithValue("@" & GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Lc), Lc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Container), Container)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If WithTrans Then
                cmd.Transaction = DBTrans
            End If
            Try
                If Not WithTrans Then Con.Open()
                cmd.ExecuteNonQuery()
                ' Serial 0 means a new row, so the generated identity is returned. Otherwise the
                ' given Serial is returned as it is.
                If Serial = 0 Then
                    Serial = cmd.Parameters("@newcode").Value
                End If
                If Not WithTrans Then Con.Close()
                Res.Finish(Serial, Result.Success, "")

            Catch sqlex As SqlException
                LogError(sqlex, " ::ImConItems.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index. It is reported as
                ' SavedBefore with Serial 0.
                If sqlex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    ' Failures are returned as a result, not thrown, even inside a transaction.
                    ' Callers in a transaction must check Res themselves.
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ImConItems.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                If Not WithTrans Then Con.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>Delete Item from Table [ImConItems]</summary>
    ''' <param name="Serial">Identity Of Item in table [ImConItems].</param>
    ''' <returns>EnumDeleteImConItem.</returns>
    ''' <remarks></remarks>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteImConItem
        Dim Result As EnumDeleteImConItem
        Dim Con As SqlConnection = Nothing
        Dim WithTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            WithTrans = True
        End If
        ' The number of rows affected is not checked, so a Serial matching no row still returns
        ' Success.
        Using DCmd As New SqlCommand("DELETE FROM ImConItems WHERE Serial=@Serial", Con)
            DCmd.CommandType = CommandType.Text
            With DCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If WithTrans Then
                    DCmd.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                DCmd.ExecuteNonQuery()
                If Not WithTrans Then
                    Con.Close()
                End If
                Result = EnumDeleteImConItem.Success
            Catch ex As Exception
                LogError(ex, " ::ImConItems.DeleteItem")
                ' Inside a transaction a new, empty exception is thrown so the caller's batch
                ' stops and can be rolled back. Without one, Error_ is returned.
                If WithTrans Then
                    Throw New Exception
                End If
                Result = EnumDeleteImConItem.Error_
            Finally
                If Not WithTrans Then Con.Dispose()
            End Try
        End Using
        Return Result
    End Function

    ''' <summary>Delete Items from table [ImConItems].</summary>
    ''' <param name="Serials">Identity List of Items in table.</param>
    ''' <returns>True => deleted successfuly.</returns>
    ''' <remarks></remarks>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim IsDeleted As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim WithTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            WithTrans = True
        End If
        ' With no transaction given, one is begun here and used for every delete, so the whole
        ' list is deleted or none of it is. An empty list commits nothing and returns
        ' True.
        Try
            If Not WithTrans Then
                Con.Open()
                DBTrans = Con.BeginTransaction()
            End If

            For Each Cd As Integer In Serials
                ' Within the transaction DeleteItem throws rather than returning Error_, so
                ' failures reach the catch below either way.
                If DeleteItem(Cd, DBTrans) <> EnumDeleteImConItem.Success Then
                    Throw New Exception
                End If
            Next
            If Not WithTrans Then
                DBTrans.Commit()
                Con.Close()
                DBTrans = Nothing
            End If
            IsDeleted = True
        Catch ex As Exception
            LogError(ex, " ::ImConItems.DeleteSomeItems")
            IsDeleted = False
            ' Inside a caller's transaction, failure is rethrown as an empty exception and rolling
            ' back is left to the caller.
            If WithTrans Then
                Throw New Exception
            End If
            ' Only a transaction begun here is rolled back, because the caller's case threw above.
            If Not IsNothing(DBTrans) Then
                DBTrans.Rollback()
                DBTrans = Nothing
            End If
        Finally
            If Not WithTrans Then Con.Dispose()
        End Try
        Return IsDeleted
    End Function

    ''' <summary>Delete Items from table [ImConItems] with specified Criteria</summary>
    ''' <param name="Filters">Filters List of Criteria.</param>
    ''' <returns>True => deleted successfuly.</returns>
    ''' <remarks></remarks>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim ReturnVal As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' The Serials are read inside the same transaction, so rows changed earlier in it are
        ' seen. Nothing or an empty Filters list matches every row with a nonzero Serial, so all
        ' of them are deleted.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each Dr As DataRow In Ds.Tables(0).Rows
            Serials.Add(Dr(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then
            ReturnVal = True
        End If
        Return ReturnVal
    End Function

    ''' <summary>Get DataSet of table [ImConItems].</summary>
    ''' <param name="Cols">Columns to be returned ,In case of Paging the first column will be used as sort if SortColumns Not specified.</param>
    ''' <param name="Filters">Filters List of Criteria.</param>
    ''' <param name="RowNumber">RowsNumber Info to return specific range of rows.</param>
    ''' <param name="ResultsCount">Number of rows to be returned.</param>
    ''' <param name="SortColumns">Sort rows of returned DataSet.</param>
    ''' <param name="RandomResults">Init Random Sort.</param>
    ''' <param name="GroupBy">Group By This Columnds, If specified GroupBy then it must be return same columns of GroupBy.</param>
    ''' <param name="DBTrans">Load in Specific Transaction [If Nothin then no transaction].</param>
    ''' <returns>DataSet.</returns>
    ''' <remarks>
    ''' Ex:GetDataTable(Cols, Nothing, New RangeInfo(1, 100), 0, Nothing,).
    ''' DataSet contains two DataTable (D0,D1) => D0 : Data ,D1 : RowsCount.
    ''' DataSet (D2,D3) => d2 : Random 100 rows ,D3 : RowsCount = 100.
    ''' DataSet (D4) => One DataTable with specified columns,columns filter and sort.</remarks>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                                 Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                                 Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, _
                                 Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sql As New StringBuilder
        Dim ParaList As New List(Of SqlParameter)
        Dim PagingQuery As Boolean = False
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then PagingQuery = True

        With sql
            ' Paging wraps the query in a CTE named tbl, which numbers the rows so that a range of
            ' row numbers can be cut out. Without paging, TOP limits a plain select.
            If PagingQuery Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next

            If PagingQuery Then
                .Append("Row_number() over ( order by ")
                Dim OrdByAdded As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        OrdByAdded = False
                    End If
                Else
                    OrdByAdded = False
                End If
                ' With no sort columns the numbering falls back to ordering by serial. EnumColumns
                ' contains Serial, so this loop finds it unless a group by leaves serial out.
                If Not OrdByAdded Then
                    Dim CurNm() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To CurNm.Length - 1
                        If CurNm(i).ToLower() = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            OrdByAdded = True
                            Exit For
                        End If
                    Next
                    If Not OrdByAdded Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' The trailing comma after the column list is kept only for paging, where
                ' Row_number() follows it.
                .Remove(.Length - 1, 1)
            End If

            ' Rows with Serial 0 are never returned. This condition also gives every filter a
            ' WHERE to attach to with its leading and/or.
            .Append(" From [ImConItems] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Parameters for the filters are collected into ParaList here and moved onto the
            ' command below.
            .Append(Getfilters(Filters, ParaList))

            'Group By
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each Grp As EnumColumns In GroupBy
                    .Append(GetColumnName(Grp)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not PagingQuery Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' TblQuery captures the whole CTE text up to ")select ", so the count statement
                ' below can reuse it unchanged.
                Dim TblQuery As String = .ToString()
                If ResultsCount > 0 Then
                    ' In paging, TOP is applied after the RowNumber range. For example, the range
                    ' 1 to 100 with ResultsCount 10 gives rows 1 to 10.
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The range is inclusive at both ends. RangeInfo(1, 100) gives rows 1 to 100,
                    ' so 100 rows.
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If
                .Append(" order by RowNumber")
                ' The second statement repeats the CTE and counts every row matching the filters,
                ' ignoring the range and TOP. It becomes table d1.
                .Append(";").Append(TblQuery).Append(" count(*) as RowsCount from tbl")
                TblQuery = Nothing
            End If
        End With

        Dim DResult As New DataSet("D")
        Dim Con As SqlConnection = Nothing
        ' Without a transaction the connection is left closed. SqlDataAdapter.Fill opens a closed
        ' connection itself and closes it again afterwards.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If
        Using Dcmd As New SqlCommand(sql.ToString(), Con)
            sql = Nothing
            If ParaList.Count > 0 Then
                For Each Pr As SqlParameter In ParaList
                    Dcmd.Parameters.Add(Pr)
                Next
                ParaList.Clear()
            End If
            ParaList = Nothing

            If Not IsNothing(DBTrans) Then
                Dcmd.Transaction = DBTrans
            End If

            Using dAdp As New SqlDataAdapter(Dcmd)
                Try
                    dAdp.Fill(DResult)
                    For i As Integer = 0 To DResult.Tables.Count - 1
                        ' Tables are renamed d0, d1 and so on. With paging, d0 holds the data and
                        ' d1 holds RowsCount.
                        DResult.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ImConItems.GetDataTable")
                    ' Inside a transaction the error is rethrown with its full text so the caller
                    ' can roll back. Otherwise only the log records it, and an empty DataSet with
                    ' no tables is returned.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString())
                    End If
                End Try
            End Using
        End Using
        Return DResult
    End Function

    ''' <summary>Update DataTable Saving Changes[Rows State Added,Deleted,Modified] into table [ImConItems].</summary>
    ''' <param name="Tablex">DataTable contains Changes[Rows State Added,Deleted,Modified].</param>
    ''' <param name="Columns">Number of Columns to be added,updated.</param>
    ''' <param name="PrimaryColumn">Primary Column Index in Table [ImConItems].</param>
    ''' <param name="DBTrans">Save in Trans[if Nothing No trans].</param>
    ''' <returns>True if commited.</returns>
    ''' <remarks>Rows with state Added or Modified will be passed to Procedure [AddImConItem] to save and update data.</remarks>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), _
                                    ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Builds one INSERT and one UPDATE text from Columns, then reuses both for every row. For
        ' Columns {Itemcode, Qty} they are "Insert Into ImConItems ([Itemcode],[Qty]) values
        ' (@Itemcode,@Qty); set @newcode=@@identity" and "Update ImConItems set
        ' Itemcode=@Itemcode,Qty=@Qty where Serial=@Serial".
        Dim sqlI As New StringBuilder("Insert Into ImConItems (")
        Dim IsCommit As Boolean
        Dim sqlUp As New StringBuilder("Update ImConItems set ")
        Dim InsValStr As New StringBuilder()
        For Each Key As EnumColumns In Columns
            sqlI.Append("[").Append(GetColumnName(Key)).Append("]").Append(",")
            If InsValStr.Length <> 0 Then
                InsValStr.Append(",")
            End If
            InsValStr.Append("@").Append(GetColumnName(Key))
            sqlUp.Append(GetColumnName(Key)).Append("=@").Append(GetColumnName(Key)).Append(",")
        Next
        sqlI.Remove(sqlI.Length - 1, 1)
        sqlI.Append(") values (").Append(InsValStr.ToString()).Append("); set @newcode=@@identity")
        InsValStr = Nothing
        sqlUp.Remove(sqlUp.Length - 1, 1)
        ' PrimaryColumn gets its own parameter for updates. A Columns list that also contains it
        ' would add the same parameter name twice.
        sqlUp.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Con As SqlConnection = Nothing
        Dim WithTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            WithTrans = True
        End If
        Using Cmd As New SqlCommand("", Con)
            Try
                If Not WithTrans Then
                    Con.Open()
                    ' With no transaction given, one is begun and held in the ByRef DBTrans during
                    ' the call, so all rows are saved or none are. It is set back to Nothing once
                    ' committed or rolled back.
                    DBTrans = Con.BeginTransaction()
                End If
                Cmd.Transaction = DBTrans
                ' Rows also contains Deleted rows until AcceptChanges. Unchanged and Detached rows
                ' are skipped.
                For Each RowTb As DataRow In Tablex.Rows
                    Select Case RowTb.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If RowTb.RowState = DataRowState.Added Then
                                Cmd.CommandText = sqlI.ToString()
                            Else
                                Cmd.CommandText = sqlUp.ToString()
                            End If
                            With Cmd.Parameters
                                ' The single command is reused for every row, so the previous
                                ' row's parameters must be cleared first.
                                .Clear()
                                For Each Key As EnumColumns In Columns
                                    ' DataTable column names must equal GetColumnName's names.
                                    ' DBNull values are sent as NULL.
                                    .AddWithValue("@" & GetColumnName(Key), RowTb(GetColumnName(Key)))
                                Next
                                If RowTb.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), RowTb(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Cmd.ExecuteNonQuery()
                            If RowTb.RowState = DataRowState.Added Then
                                ' The new identity is always written to the Serial column,
                                ' whatever PrimaryColumn is. Rows keep their Added or Modified
                                ' state, because AcceptChanges is not called here.
                                RowTb(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A Deleted row's current values cannot be read, so its key comes from
                            ' the Original version. Inside the transaction, DeleteItem throws on
                            ' failure.
                            DeleteItem(RowTb(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not WithTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                IsCommit = True
            Catch ex As Exception
                LogError(ex, " ::ImConItems.UpdateDataTable")
                IsCommit = False
                ' Inside a caller's transaction the caller must roll back. Rows that already
                ' received a new Serial above keep it even after the rollback.
                If WithTrans Then
                    Throw New Exception
                End If
                ' This point is reached only for a transaction begun here, because the caller's
                ' case threw above.
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
            Finally
                If Not WithTrans Then Con.Dispose()
            End Try
        End Using
        Return IsCommit
    End Function

    ''' <summary>Get List of Objects of table [ImConItems].</summary>
    ''' <param name="Cols">Columns to be returned ,In case of Paging the first column will be used as sort if SortColumns Not specified.</param>
    ''' <param name="Filters">Filters List of Criteria.</param>
    ''' <param name="RowNumber">RowsNumber Info to return specific range of rows.</param>
    ''' <param name="ResultsCount">Number of rows to be returned.</param>
    ''' <param name="SortColumns">Sort rows of returned DataSet.</param>
    ''' <param name="GroupBy">Group By This Columnds, If specified GroupBy then it must be return same columns of GroupBy.</param>
    ''' <returns>List of ImConItemInfo.</returns>
    ''' <remarks>
    ''' Ex: GetListDataObj(Cols, Nothing, New RangeInfo(1, 100), 0, Nothing).
    ''' the above line will return 100 objects.</remarks>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), _
                     Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, _
                     Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ImConItemInfo)
        Dim LstImConItem As New List(Of ImConItemInfo)
        Try
            ' Always reads without a transaction and without random order. Any error, including an
            ' empty DataSet, returns Nothing rather than an empty list.
            For Each Dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim ImConItem As New ImConItemInfo
                ' Only the columns in Cols are filled. The others keep their defaults, so 0 here
                ' can also mean the column was not selected.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Serial = Dr(GetColumnName(Col))
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Itemcode = Dr(GetColumnName(Col))
                        Case EnumColumns.Qty
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Qty = Dr(GetColumnName(Col))
                        Case EnumColumns.Packsize
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Packsize = Dr(GetColumnName(Col))
                        Case EnumColumns.Packcode
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Packcode = Dr(GetColumnName(Col))
                        Case EnumColumns.Weight
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Weight = Dr(GetColumnName(Col))
                        Case EnumColumns.Volume
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Volume = Dr(GetColumnName(Col))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Remarks = Dr(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Servernow = Dr(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Scode = Dr(GetColumnName(Col))
                        Case EnumColumns.Lc
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Lc = Dr(GetColumnName(Col))
                        Case EnumColumns.Container
                            If Not IsDBNull(Dr(GetColumnName(Col))) Then ImConItem.Container = Dr(GetColumnName(Col))
                    End Select
                Next
                LstImConItem.Add(ImConItem)
            Next
        Catch ex As Exception
            LogError(ex, " :: ImConItems.GetListDataObj")
            LstImConItem = Nothing
        End Try
        Return LstImConItem
    End Function

    ''' <summary>Get ImConItemInfo object in table [ImConItems].</summary>
    ''' <param name="Serial">Return Object with Serial Value.</param>
    ''' <param name="Itemcode">Return Object with Itemcode Value.</param>
    ''' <param name="Qty">Return Object with Qty Value.</param>
    ''' <param name="Packsize">Return Object with Packsize Value.</param>
    ''' <param name="Packcode">Return Object with Packcode Value.</param>
    ''' <param name="Weight">Return Object with Weight Value.</param>
    ''' <param name="Volume">Return Object with Volume Value.</param>
    ''' <param name="Remarks">Return Object with Remarks Value.</param>
    ''' <param name="Servernow">Return Object with Servernow Value.</param>
    ''' <param name="Scode">Return Object with Scode Value.</param>
    ''' <param name="Lc">Return Object with Lc Value.</param>
    ''' <param name="Container">Return Object with Container Value.</param>
    ''' <returns>ImConItemInfo Object.</returns>
    ''' <remarks>This Object not saved.</remarks>
    Public Function GetObject(ByVal Serial As Integer, ByVal Itemcode As Integer, ByVal Qty As Decimal, ByVal Packsize As Decimal, ByVal Packcode As Integer, ByVal Weight As Decimal, ByVal Volume As Decimal, ByVal Remarks As String, ByVal Servernow As DateTime, ByVal Scode As Integer, ByVal Lc As Integer, ByVal Container As Integer) As ImConItemInfo
        ' Only builds the object in memory. Nothing is read from or written to the table.
        Dim ReturnedObj As New ImConItemInfo
        With ReturnedObj
            .Serial = Serial
            .Itemcode = Itemcode
            .Qty = Qty
            .Packsize = Packsize
            .Packcode = Packcode
            .Weight = Weight
            .Volume = Volume
            .Remarks = Remarks
            .Servernow = Servernow
            .Scode = Scode
            .Lc = Lc
            .Container = Container
        End With

        Return ReturnedObj
    End Function

    ''' <summary>Get or Update Itemcode in table [ImConItems].</summary>
    ''' <value>Update Itemcode Value.</value>
    ''' <returns>Itemcode Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Default Public Property Itemcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get 'Get 
            ' The cached value is returned only when DataObj holds this Serial. Otherwise the row
            ' is loaded, and LoadItem then caches that row for later calls.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Itemcode
            Else
                ' LoadItem returns Nothing when the read fails, and an object with default values
                ' (Serial 0) when no row has this Serial.
                Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
            End If
        End Get
        Set(ByVal value As Integer) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Itemcode)
                Dim sql As New StringBuilder("Update ImConItems set ")
                ' Serial is an Integer, so it is appended as a plain number literal. Only the new
                ' value goes in as a parameter.
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        ' Inside a transaction a new exception carrying the original is thrown so
                        ' the caller can roll back, and the original is not logged on this path.
                        ' Without a transaction the failure is logged and rethrown.
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Itemcode")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            ' A failed update throws above, so this runs only after a successful update or when
            ' UpdateDB is False.
            If UpdateInternalObj Then
                ' Only a cached object with this Serial is changed. Otherwise the cache is
                ' left as it is, and the next get loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Itemcode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Qty in table [ImConItems].</summary>
    ''' <value>Update Qty Value.</value>
    ''' <returns>Qty Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Qty(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qty
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qty
            End If
        End Get
        Set(ByVal value As Decimal) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Qty)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        ' The transaction path throws a new exception carrying the original.
                        ' Otherwise the error is logged and rethrown, so the cache below is not
                        ' updated.
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Qty")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Qty = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Packsize in table [ImConItems].</summary>
    ''' <value>Update Packsize Value.</value>
    ''' <returns>Packsize Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Packsize(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packsize
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packsize
            End If
        End Get
        Set(ByVal value As Decimal) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Packsize)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Packsize")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Packsize = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Packcode in table [ImConItems].</summary>
    ''' <value>Update Packcode Value.</value>
    ''' <returns>Packcode Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Packcode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Packcode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Packcode
            End If
        End Get
        Set(ByVal value As Integer) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Packcode)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Packcode")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Packcode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Weight in table [ImConItems].</summary>
    ''' <value>Update Weight Value.</value>
    ''' <returns>Weight Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Weight(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Weight
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Weight
            End If
        End Get
        Set(ByVal value As Decimal) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Weight)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Weight")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Weight = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Volume in table [ImConItems].</summary>
    ''' <value>Update Volume Value.</value>
    ''' <returns>Volume Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Volume(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Volume
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Volume
            End If
        End Get
        Set(ByVal value As Decimal) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Volume)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Volume")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Volume = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Remarks in table [ImConItems].</summary>
    ''' <value>Update Remarks Value.</value>
    ''' <returns>Remarks Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Remarks
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Remarks
            End If
        End Get
        Set(ByVal value As String) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Remarks")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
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
    ''' <summary>Get or Update Servernow in table [ImConItems].</summary>
    ''' <value>Update Servernow Value.</value>
    ''' <returns>Servernow Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial. A field never loaded or
            ' set reads as DateTime.MinValue.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date) 'Set
            ' SaveData never passes Servernow, so this setter is the only place in this class that
            ' writes that column.
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Servernow")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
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
    ''' <summary>Get or Update Scode in table [ImConItems].</summary>
    ''' <value>Update Scode Value.</value>
    ''' <returns>Scode Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Scode")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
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
    ''' <summary>Get or Update Lc in table [ImConItems].</summary>
    ''' <value>Update Lc Value.</value>
    ''' <returns>Lc Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Lc(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Lc
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Lc
            End If
        End Get
        Set(ByVal value As Integer) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Lc)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Lc")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Lc = value
                End If
            End If
        End Set
    End Property
    ''' <summary>Get or Update Container in table [ImConItems].</summary>
    ''' <value>Update Container Value.</value>
    ''' <returns>Container Value.</returns>
    ''' <remarks>Update if [Ref Obj Not Nothing (loaded by other property)] and [Update DB = True] and [Update Obj = True].</remarks>
    Public Property Container(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get 'Get 
            ' Returns the cached DataObj value when it holds this Serial, under the same rules as
            ' Itemcode.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Container
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Container
            End If
        End Get
        Set(ByVal value As Integer) 'Set
            If UpdateDB Then
                Dim ColName As String = GetColumnName(EnumColumns.Container)
                Dim sql As New StringBuilder("Update ImConItems set ")
                sql.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Con As SqlConnection = Nothing
                Dim WithTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    WithTrans = True
                End If
                Using cmd As New SqlCommand(sql.ToString(), Con)
                    sql = Nothing
                    cmd.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If WithTrans Then
                            cmd.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If Not WithTrans Then Con.Close()

                    Catch ex As Exception
                        If WithTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::ImConItems.Container")
                        Throw
                    Finally
                        If Not WithTrans Then Con.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Container = value
                End If
            End If
        End Set
    End Property

    ''' <summary>Get column name of table [ImConItems].</summary>
    ''' <param name="Col">EnumColumns value.</param>
    ''' <returns>Column Name.</returns>
    ''' <remarks></remarks>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Dim ColName As String = ""
        ' Names equal the enum member names. The text from here is placed directly into SQL.
        Select Case Col
            Case EnumColumns.Serial
                ColName = "Serial"
            Case EnumColumns.Itemcode
                ColName = "Itemcode"
            Case EnumColumns.Qty
                ColName = "Qty"
            Case EnumColumns.Packsize
                ColName = "Packsize"
            Case EnumColumns.Packcode
                ColName = "Packcode"
            Case EnumColumns.Weight
                ColName = "Weight"
            Case EnumColumns.Volume
                ColName = "Volume"
            Case EnumColumns.Remarks
                ColName = "Remarks"
            Case EnumColumns.Servernow
                ColName = "Servernow"
            Case EnumColumns.Scode
                ColName = "Scode"
            Case EnumColumns.Lc
                ColName = "Lc"
            Case EnumColumns.Container
                ColName = "Container"
            ' An empty name lets a filter emit no column text.
            Case EnumColumns.NoColumnName
                ColName = ""
            ' A value outside the enum gives whatever ToString returns for it.
            Case Else
                ColName = Col.ToString
        End Select
        Return ColName
    End Function
    
    ''' <summary>
    ''' Sort columns are bracketed and joined by commas. Nothing or an empty list gives an empty
    ''' string unless RandomResults is set.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sortcmd As New StringBuilder
        With sortcmd
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each ColmnSort As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(ColmnSort.Column)).Append("]").Append(IIf(ColmnSort.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            ' newid() gives every row a fresh random value. With sort columns it only breaks ties,
            ' and without them the whole order is random.
            If RandomResults Then
                If sortcmd.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sortcmd.ToString()
    End Function

    ''' <summary>
    ''' Each criterion emits, in order: its and/or connector, an optional "(", for Contains the
    ''' operation text and "(", the column, the operator or ", ", the value, ")" for Contains, and
    ''' an optional closing ")".
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sqlFilter As New StringBuilder
        If Not IsNothing(Filters) Then
            With sqlFilter
                Dim WithCriteria As Boolean = True
                For Each Criteria In Filters
                    WithCriteria = True
                    ' A disabled range drops the whole criterion, including its connector and any
                    ' bracket it carries.
                    If Criteria.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Criteria.KeyValue) Then WithCriteria = CType(Criteria.KeyValue, RangeInfo).Enable
                    End If
                    If WithCriteria Then
                        Select Case Criteria.ConditionType
                            ' The first criterion joins onto the fixed "Serial<>0" clause, so it
                            ' also needs And_ or OR_.
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Criteria.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Criteria.Operation)).Append("(")
                        End Select
                        Select Case Criteria.ColName
                            ' NoColumnName emits no column text, so the criterion consists only of
                            ' its operator and value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Criteria.ColName))
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Criteria.Operation))
                        End Select

                        Select Case Criteria.DataType
                            Case EnumDataType.Txt
                                Select Case Criteria.Operation
                                    Case EnumOperation.Contains
                                        ' Txt parameters get numbered names, so two Txt criteria
                                        ' on the same column each have their own parameter.
                                        .Append(AddFilterParameter(GetSearchQuery(Criteria.KeyValue.ToString(), Criteria.ContainsType), PList))
                                    Case Else
                                        .Append(AddFilterParameter(Criteria.KeyValue.ToString(), PList))
                                End Select
                            Case EnumDataType.ListOfInteger
                                ' ListOfInteger and Int values are written into the SQL text as
                                ' literals, not as parameters. KeyValue must convert to these
                                ' types.
                                .Append(GetSerialsStrFromList(CType(Criteria.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                .Append(CType(Criteria.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If WithCriteria Then
                                    With CType(Criteria.KeyValue, RangeInfo)
                                        ' A range produces "@fN And @fM", using two parameters
                                        ' taken from FromValue and ToValue.
                                        sqlFilter.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                    End With
                                End If
                            ' No_DATA adds no value text at all.
                            Case EnumDataType.No_DATA
                            Case Else
                                .Append(AddFilterParameter(Criteria.KeyValue, PList))
                        End Select

                        Select Case Criteria.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Criteria.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If
                Next
            End With
        End If
        Return sqlFilter.ToString()
    End Function
    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        Dim ParamName As String = "@f" & PList.Count
        PList.Add(New SqlParameter(ParamName, If(Value, DBNull.Value)))
        Return ParamName
    End Function

    ''' <summary>
    ''' Joins the words of a search string for a Contains filter. Outside quotes, words are joined
    ''' by And or Or. Inside a quoted phrase they are joined by "near". For example, "big red" box
    ''' with And_ becomes "big near red" And box.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SqlFinal As New StringBuilder
        ' The string is split on spaces, and the empty words that consecutive spaces would give
        ' are dropped.
        Dim words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim WithIn_Quotation As Boolean = False
        With SqlFinal
            While i < words.Length
                If i <> 0 Then
                    If WithIn_Quotation Then
                        ' No "near" is added beside a word that is a lone quote mark.
                        If words(i - 1) <> """" And words(i) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' Empty_ adds no connector, so the words run together.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' A word with an odd number of quotes toggles the phrase state, so a word quoted at
                ' both ends such as "one" in quotes leaves it as it was.
                If (words(i).Length - words(i).Replace("""", "").Length) Mod 2 = 1 Then 'start quotation
                    If WithIn_Quotation Then
                        WithIn_Quotation = False
                    Else
                        WithIn_Quotation = True
                    End If
                End If

                SqlFinal.Append(words(i))
                i += 1
            End While
        End With
        Return SqlFinal.ToString()
    End Function


    ''' <summary>Remove Noise Words from string.</summary>
    ''' <param name="s">Sring value to be removed Noise Words from.</param>
    ''' <returns>string value removed from it noise words.</returns>
    ''' <remarks></remarks>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' The list holds common English words, the digits 0 to 9 and single letters.
        ' \b keeps matches to whole words, so 1 matches on its own but not inside 12. The $ in the
        ' list is the regex end-of-input anchor, not a dollar sign.
        Dim sList As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|" & _
                      "be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|" & _
                      "each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|" & _
                      "its|just|like|make|many|me|might|more|most|much|must|my|" & _
                      "never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|" & _
                      "should|since|so|some|still|such|take|than|that|the|their|them|then|" & _
                      "there|these|they|this|those|through|to|too|under|up|use|very|want|was|" & _
                      "way|we|well|were|what|when|where|which|while|who|will|with|would|you|" & _
                      "your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"

        ' Each match, together with one space on either side, becomes one space. "the red box"
        ' becomes " red box", which the last two steps reduce to "red box".
        Dim s1 As String = System.Text.RegularExpressions.Regex.Replace(s, sList, _
                 " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Collapses the runs of spaces left by adjacent removed words.
        s1 = System.Text.RegularExpressions.Regex.Replace(s1, "\s+", " ")
        Return s1.Trim
    End Function

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Only the cached record is released. Connections are opened and closed per call, so there
        ' is nothing else to free, and a second call changes nothing.
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub


    ''' <summary>Delete Result </summary>
    ''' <remarks></remarks>
    Public Enum EnumDeleteImConItem
        ''' <summary>
        ''' Error_ is the zero value, so an unassigned result reads as Error_.
        ''' </summary>
        Error_
        Success
    End Enum

End Class
