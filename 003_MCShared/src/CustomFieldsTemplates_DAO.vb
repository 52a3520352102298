' Reads and writes rows of the CustomFieldsTemplates table on SQL Server, with each row carried as
' a CustomFieldsTemplateInfo. LoadItem reads one row and stores it in the DataObj cache, which the
' indexed properties read first and whose fields their setters update after writing one column.
' Inserts go through the AddCustomFieldsTemplate stored procedure in SaveData, batch edits go
' through UpdateDataTable, and deletes go by Serial or by filters. Queries are assembled by
' GetDataTable from column lists, Criteria filters (Getfilters, with numbered parameters) and
' SortColumn lists (GetSortQuery), with optional paging by ROW_NUMBER. The write methods take an
' optional SqlTransaction: given one, they use its connection and leave opening, committing and
' closing to the caller; without one, they manage their own connection, and the multi-row writes
' open a local transaction.
Imports System.Data.SqlClient
Imports System.Text
Imports System.Text.RegularExpressions
Public Class CustomFieldsTemplates_DAO
    Inherits SoftexDAO
    Implements IDisposable

#Region " Member Variables "

    ''' <summary>
    ''' Single cached record. LoadItem fills it, the property setters update it when it holds their
    ''' Serial, and the property getters read it before going to the database.
    ''' </summary>
    Dim DataObj As CustomFieldsTemplateInfo = Nothing

#End Region

#Region " Constructors "

    ''' <summary>
    ''' Both arguments go straight to the base constructor, and no connection is opened here; every
    ''' method below builds its own connection from ConStr unless it is handed a transaction.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.new(_ConStr, _DBName)
    End Sub

#End Region
    ''' <summary>
    ''' Each member maps to a column name through GetColumnName, and that name is used both in SQL
    ''' text and as the DataTable or reader column to read, so a renamed member must be matched
    ''' there.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Entitytype
        Description
        Scode
        Servernow
        Name
        Datatype
        Status
        Category

        ''' <summary>
        ''' Maps to an empty name; in a Criteria it makes Getfilters write the operator and value
        ''' with no column before them.
        ''' </summary>
        NoColumnName
    End Enum

#Region "Criteria Class"
    ''' <summary>
    ''' One condition of a WHERE clause, turned into SQL by Getfilters in list order; ConditionType
    ''' joins it to what came before, Position adds an opening or closing bracket, and ContainsType
    ''' matters only for Contains text searches.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As SoftexDAO.EnumDataType
        ''' <summary>
        ''' The expected type follows DataType: a RangeInfo for RangeValues, a List(Of Integer) for
        ''' ListOfInteger, an Integer for Int, and any value for the parameterised cases.
        ''' </summary>
        Public KeyValue As Object = New Object()
        Public Operation As SoftexDAO.EnumOperation
        Public ConditionType As SoftexDAO.EnumCondition_And_Or
        Public Position As SoftexDAO.EnumConditionPosition
        Public ContainsType As SoftexDAO.EnumCondition_And_Or

        Public Sub New()
        End Sub
        ''' <summary>
        ''' With the defaults, the condition is joined with " and " and has no brackets; for
        ''' example, a Status filter with DataType Int and value 1 becomes " and Status", then the
        ''' text GetOperation gives for the operation, then "1".
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As SoftexDAO.EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, Optional ByVal CondType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As SoftexDAO.EnumConditionPosition = SoftexDAO.EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
            Me.ColName = Column
            Me.DataType = DataType_
            Me.KeyValue = Value
            Me.Operation = Operation_
            Me.ConditionType = CondType
            Me.Position = ConditionPosition
            Me.ContainsType = ContainsSearchType
        End Sub
    End Class
#End Region

#Region "Sort Class"
    ''' <summary>
    ''' One ORDER BY entry; GetSortQuery writes it as the bracketed column name, with " desc" when
    ''' IsDesc is set.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Me.Column = Col
            Me.IsDesc = IsDescending
        End Sub
    End Class
#End Region


#Region "DataInfoClass"
    ''' <summary>
    ''' Plain record of one row; a column that is not read (DBNull, or not in the requested columns)
    ''' keeps the default here: 0 for integers, "" for strings.
    ''' </summary>
    Public Class CustomFieldsTemplateInfo
        Public Serial As Int32
        Public Entitytype As Int32
        Public Description As String = ""
        Public Scode As Int32
        ''' <summary>
        ''' Keeps the default Date value when the column is DBNull or not selected.
        ''' </summary>
        Public Servernow As Date
        Public Name As String = ""
        Public Datatype As Int32
        Public Status As Int32
        Public Category As Int32
    End Class
#End Region

#Region "Load Item Method"
    ''' <summary>
    ''' Reads one row by Serial with a parameterised select. It returns a filled object, an object
    ''' still holding its defaults when no row matches, or Nothing when the query fails. By default
    ''' it also replaces the DataObj cache with that result.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As CustomFieldsTemplateInfo
        Dim CustomFieldsTemplateObj As New CustomFieldsTemplateInfo()
        Using SqlCon As New SqlConnection(ConStr)
            ' Every column is selected, but only the ones named in EnumColumns are copied; Serial
            ' goes in as a parameter, not as text.
            Using SqlCmd As New SqlCommand("select * from [CustomFieldsTemplates] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", SqlCon)
                SqlCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    SqlCon.Open()
                    Dim Reader As SqlDataReader = SqlCmd.ExecuteReader
                    ' When no row matches, nothing is copied, so the returned object keeps Serial
                    ' 0 and all other defaults.
                    If (Reader.Read()) Then
                        ' Serial comes from the argument, not the reader; it is set only when a
                        ' row was found.
                        CustomFieldsTemplateObj.Serial = Serial
                        ' Each column is read only when it is not DBNull, so a NULL in the table
                        ' leaves the field at its default instead of failing the cast.
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Entitytype))) Then CustomFieldsTemplateObj.Entitytype = CType(Reader(GetColumnName(EnumColumns.Entitytype)), Int32)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Description))) Then CustomFieldsTemplateObj.Description = CType(Reader(GetColumnName(EnumColumns.Description)), String)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then CustomFieldsTemplateObj.Scode = CType(Reader(GetColumnName(EnumColumns.Scode)), Int32)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then CustomFieldsTemplateObj.Servernow = CType(Reader(GetColumnName(EnumColumns.Servernow)), Date)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Name))) Then CustomFieldsTemplateObj.Name = CType(Reader(GetColumnName(EnumColumns.Name)), String)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Datatype))) Then CustomFieldsTemplateObj.Datatype = CType(Reader(GetColumnName(EnumColumns.Datatype)), Int32)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then CustomFieldsTemplateObj.Status = CType(Reader(GetColumnName(EnumColumns.Status)), Int32)
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Category))) Then CustomFieldsTemplateObj.Category = CType(Reader(GetColumnName(EnumColumns.Category)), Int32)
                    End If
                    Reader.Close()
                    Reader = Nothing
                    SqlCon.Close()
                Catch ex As Exception
                    LogError(ex, " :: CustomFieldsTemplates.LoadItem")
                    ' Any failure, from opening through reading, is logged and turns the result
                    ' into Nothing; callers must handle Nothing as well as an empty object.
                    CustomFieldsTemplateObj = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced even by Nothing or by an empty object, so a failed or missing load
        ' also drops whatever was cached before.
        If (UpdateInternalObj) Then DataObj = CustomFieldsTemplateObj
        Return CustomFieldsTemplateObj
    End Function
#End Region

#Region "Save Data Method"

    ''' <summary>
    ''' Sends all editable fields to the AddCustomFieldsTemplate stored procedure and returns a
    ''' SaveResult that holds the saved Serial on success. Servernow is not among the parameters.
    ''' Unlike the delete methods, a failure here is only logged and returned, even inside a
    ''' caller's transaction.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Int32, ByVal Entitytype As Int32, ByVal Description As String, ByVal Scode As Int32, ByVal Name As String, ByVal Datatype As Int32, ByVal Status As Int32, ByVal Category As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Res As New SaveResult()
        Dim SqlCon As SqlConnection = Nothing
        Dim UseTrans As Boolean = False

        ' With a caller transaction, its connection is borrowed as it is: this method neither
        ' opens nor closes it and leaves commit or rollback to the caller.
        If (IsNothing(DBTrans)) Then
            SqlCon = New SqlConnection(ConStr)
        Else
            SqlCon = DBTrans.Connection
            UseTrans = True
        End If

        Using SqlCmd As New SqlCommand("AddCustomFieldsTemplate", SqlCon)
            SqlCmd.CommandType = CommandType.StoredProcedure
            With SqlCmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Entitytype), Entitytype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Description), Description)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Datatype), Datatype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Category), Category)
                ' The procedure reports the Serial of a newly created row through this output
                ' parameter.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If UseTrans = True Then SqlCmd.Transaction = DBTrans
            Try
                If Not UseTrans Then SqlCon.Open()
                SqlCmd.ExecuteNonQuery()
                ' The output is used only for Serial 0. For example, Serial 0 with @newcode set to
                ' 57 gives 57, while Serial 12 stays 12 whatever @newcode holds.
                If Serial = 0 Then Serial = CType(SqlCmd.Parameters.Item("@newcode").Value, Integer)
                If Not UseTrans Then SqlCon.Close()
                Res.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::CustomFieldsTemplates.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, which is reported as
                ' SavedBefore instead of a general error.
                If (ex.Number = 2601) Then
                    Res.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    Res.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::CustomFieldsTemplates.SaveData")
                Res.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection made here is disposed; a borrowed transaction connection stays
                ' open for the caller.
                If Not UseTrans Then SqlCon.Dispose()
            End Try

        End Using

        Return Res
    End Function
#End Region

#Region " Delete Methods "
    ''' <summary>
    ''' Result of DeleteItem; Error_ is also the starting value, so every path that does not reach
    ''' Success reports an error.
    ''' </summary>
    Public Enum EnumDeleteCustomFieldsTemplate
        Error_ = 0
        Success
    End Enum

    ''' <summary>
    ''' Deletes the row with the given Serial, using the caller's transaction when one is given;
    ''' without one, it opens and disposes its own connection.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteCustomFieldsTemplate
        Dim Res As EnumDeleteCustomFieldsTemplate = EnumDeleteCustomFieldsTemplate.Error_, SqlCon As SqlConnection = Nothing
        Dim UseTrans As Boolean = False

        If IsNothing(DBTrans) Then
            SqlCon = New SqlConnection(ConStr)
        Else
            SqlCon = DBTrans.Connection
            UseTrans = True
        End If

        Using sqlcmd As New SqlClient.SqlCommand("DELETE FROM CustomFieldsTemplates WHERE Serial=@Serial", SqlCon)
            sqlcmd.CommandType = CommandType.Text
            sqlcmd.Parameters.AddWithValue("@Serial", Serial)
            Try
                If UseTrans Then
                    sqlcmd.Transaction = DBTrans
                Else
                    SqlCon.Open()
                End If
                ' The affected row count is not checked, so a Serial that matches no row still
                ' yields Success.
                sqlcmd.ExecuteNonQuery()
                If Not UseTrans Then SqlCon.Close()
                Res = EnumDeleteCustomFieldsTemplate.Success
            Catch ex As Exception
                LogError(ex, " ::CustomFieldsTemplates.DeleteItem")
                If UseTrans Then
                    ' Inside a transaction the failure is logged and then surfaces as a new, empty
                    ' Exception, so callers such as DeleteSomeItems and UpdateDataTable stop at
                    ' once; rollback stays with the transaction's owner.
                    Throw New Exception
                Else
                    Res = EnumDeleteCustomFieldsTemplate.Error_
                End If
            Finally
                If Not UseTrans Then SqlCon.Dispose()
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes every Serial in the list through DeleteItem, all on one transaction, and returns
    ''' True only if all of them went through.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Int32), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim SqlCon As SqlConnection = Nothing
        Dim UseTrans As Boolean = False

        If (IsNothing(DBTrans)) Then
            SqlCon = New SqlConnection(ConStr)
        Else
            SqlCon = DBTrans.Connection
            UseTrans = True
        End If

        Try
            If (Not UseTrans) Then
                SqlCon.Open()
                ' When no transaction is given, one is opened here so the whole list is deleted or
                ' none of it is. The ByRef DBTrans holds this transaction during the call and is set
                ' back to Nothing afterwards.
                DBTrans = SqlCon.BeginTransaction()
            End If
            ' An empty list deletes nothing; without a caller transaction the empty local
            ' transaction is still committed and the result is True.
            For Each SerialNum As Int32 In Serials
                ' Inside a transaction DeleteItem throws on failure rather than returning Error_,
                ' so this check and that throw both end in the Catch below.
                If (DeleteItem(SerialNum, DBTrans) <> EnumDeleteCustomFieldsTemplate.Success) Then
                    Throw New Exception
                End If
            Next
            If Not (UseTrans) Then
                DBTrans.Commit()
                SqlCon.Close()
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::CustomFieldsTemplates.DeleteSomeItems")
            Res = False
            If UseTrans Then
                ' With a caller transaction nothing is rolled back here: a plain new Exception is
                ' thrown and the caller decides about its transaction.
                Throw New Exception
            Else
                ' The local transaction is rolled back so that none of the list stays deleted;
                ' DBTrans can still be Nothing if opening the connection failed.
                If (Not IsNothing(DBTrans)) Then DBTrans.Rollback()
            End If
        Finally
            ' In a single-line If, every statement after the colon belongs to the If, so both the
            ' reset and the Dispose happen only for the connection created here.
            If Not UseTrans Then DBTrans = Nothing : SqlCon.Dispose()
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Finds the Serials that match the filters, then deletes them through the list overload,
    ''' within the same transaction when one is given.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Res As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)

        Dim Serials As New List(Of Int32)
        Dim Row As DataRow

        ' Only the Serial column is selected; when Filters is Nothing or empty, the query keeps
        ' just its Serial<>0 condition, so every row with a nonzero Serial is selected and then
        ' deleted.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, DBTrans:=DBTrans)
        ' Without a transaction, a failed query comes back as a DataSet with no tables, and the
        ' method returns False before deleting anything.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row In Ds.Tables(0).Rows
            Serials.Add(CType(Row(GetColumnName(EnumColumns.Serial)), Int32))
        Next

        If (DeleteSomeItems(Serials, DBTrans) = True) Then
            Res = True
        End If
        Return Res
    End Function

#End Region
#Region " General Methods "

    ''' <summary>
    ''' Builds and runs a select on CustomFieldsTemplates and returns the result as a DataSet.
    ''' Without an enabled RowNumber, it is one query with optional TOP, GROUP BY and ORDER BY. With
    ''' one, a common table expression numbers the rows, and the DataSet holds the requested page in
    ''' "d0" and the total row count in "d1". Errors are logged; they are rethrown only when a
    ''' transaction is given.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SqlQry As New StringBuilder()
        Dim PList As List(Of SqlParameter) = New List(Of SqlParameter)()
        Dim CalculateRowNum As Boolean = False
        ' Paging is used only when RowNumber is given and enabled; a disabled RowNumber leaves the
        ' plain query.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then CalculateRowNum = True

        With SqlQry
            If CalculateRowNum Then
                ' In paging mode the whole filtered select becomes the expression "tbl", which is
                ' queried twice further on.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' TOP goes on the inner select only in plain mode; in paging mode it is added to
                ' the outer select at the end instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If

            'Adding Columns Names
            For Each Col As EnumColumns In Cols
                ' Every column is followed by a comma; the last comma is either followed by the
                ' Row_number expression or removed below.
                .Append(GetColumnName(Col)).Append(",")
            Next

            'Adding Row Number Column
            If CalculateRowNum Then
                ' The row number uses the caller's sort order when there is one, so page
                ' boundaries follow that order.
                .Append("Row_number() over ( order by ")

                Dim Temp As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns a full clause such as " order by [Name]
                        ' desc,[Serial]"; stripping " order by " leaves "[Name] desc,[Serial]" to
                        ' go inside over().
                        .Append(GetSortQuery(SortColumns, RandomResults).Replace(" order by ", ""))
                    Else : Temp = False
                    End If
                Else : Temp = False
                End If

                ' Without sort columns the row number falls back to serial. The enum always has a
                ' Serial member, so this loop finds it unless a group by leaves serial out.
                If Not Temp Then
                    Dim ColsNames As String() = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColsNames.Length - 1
                        If ColsNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            Temp = True
                            Exit For
                        End If
                    Next

                    If Not Temp Then
                        ' Used when a group by leaves out serial: the first requested column then
                        ' orders the numbering.
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If

                .Append(") as 'RowNumber'")
            Else
                ' In plain mode the trailing comma after the last column is removed here.
                .Remove(.Length - 1, 1)
            End If


            'FROM
            .Append(" From [CustomFieldsTemplates] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Serial<>0 is always in the WHERE clause, so rows with Serial 0 are never returned;
            ' each filter starts with its own " and " or " or ", and the values it needs are added
            ' to PList.
            .Append(Getfilters(Filters, PList))
            ' The grouped columns are joined with commas and the trailing comma removed; the
            ' selected columns should suit the grouping, since the query is sent as written.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each ColItem As EnumColumns In GroupBy
                    .Append(GetColumnName(ColItem)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If Not CalculateRowNum Then
                ' In paging mode no ORDER BY goes on the inner select; the order comes from the
                ' over() clause and from "order by RowNumber" on the outer select.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' Captures the text so far, which runs from "with tbl as (" up to ")select ", so
                ' the same expression can start the second statement that counts the rows.
                Dim TempStr = .ToString()

                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' Both bounds are inclusive: FromValue 11 and ToValue 20 return rows 11 to 20,
                    ' the second page of ten.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If

                .Append(" order by RowNumber")
                ' The batch ends up as two statements on the same expression: the page ordered by
                ' RowNumber, then " count(*) as RowsCount from tbl", which counts all filtered
                ' rows, not just the page.
                .Append(";").Append(TempStr).Append(" count(*) as RowsCount from tbl")
                TempStr = Nothing
            End If
        End With

        Dim RetDataSet As New DataSet("D")
        Dim SqlCon As SqlConnection = Nothing

        ' The connection is never opened here: SqlDataAdapter.Fill opens a closed connection and
        ' closes it again, and it leaves an already open transaction connection open.
        If (IsNothing(DBTrans)) Then
            SqlCon = New SqlConnection(ConStr)
        Else
            SqlCon = DBTrans.Connection
        End If

        Using SqlCmd As New SqlCommand(SqlQry.ToString(), SqlCon)
            SqlQry = Nothing
            If (PList.Count > 0) Then
                For Each Param As SqlParameter In PList
                    ' The parameters collected by Getfilters are attached to the command in the
                    ' same order, matching the @FilterValue names in the text.
                    SqlCmd.Parameters.Add(Param)
                Next
                PList.Clear()
            End If
            PList = Nothing

            If Not (IsNothing(DBTrans)) Then
                SqlCmd.Transaction = DBTrans
            End If

            Using sdr As New SqlDataAdapter(SqlCmd)
                Try
                    sdr.Fill(RetDataSet)
                    For i As Integer = 0 To RetDataSet.Tables.Count - 1
                        ' Tables are renamed d0, d1 and so on in result order, so in paging mode
                        ' d0 is the page and d1 the count.
                        RetDataSet.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    ' Without a transaction the error is only logged, and the DataSet comes back
                    ' with no tables or only some of them; callers that index Tables(0) must
                    ' expect this.
                    LogError(ex, " ::CustomFieldsTemplates.GetDataTable")
                    If Not IsNothing(DBTrans) Then
                        ' Inside a transaction the error is rethrown with the full exception text
                        ' as its message, so the caller can roll back.
                        Throw New Exception(ex.ToString())
                    End If
                End Try

            End Using
        End Using

        Return RetDataSet
    End Function

#End Region
#Region "Update Data Table"
    ''' <summary>
    ''' Writes the pending changes of an edited DataTable back to the table. Added rows become
    ''' inserts of Columns, Modified rows become updates keyed by PrimaryColumn, and Deleted rows
    ''' are removed by their Serial. The DataTable must have a column for each listed column, for
    ''' PrimaryColumn and for Serial.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Starts as False, so every path that does not reach the end of the loop reports failure.
        Dim ResuFlag As Boolean
        ' For Columns Name and Status with PrimaryColumn Serial, the texts become "Insert Into
        ' CustomFieldsTemplates ([Name],[Status]) values (@Name,@Status); set @newcode=@@identity"
        ' and "Update CustomFieldsTemplates set Name=@Name,Status=@Status where Serial=@Serial".
        Dim InsertQuery As StringBuilder = New StringBuilder("Insert Into CustomFieldsTemplates (")
        Dim UpdateQuery As StringBuilder = New StringBuilder("Update CustomFieldsTemplates set ")

        Dim Params As New StringBuilder()
        For Each Col As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' The length is used as a Boolean, so a comma goes in front of every parameter name
            ' but the first.
            If Params.Length Then Params.Append(",")
            Params.Append("@").Append(GetColumnName(Col))
            UpdateQuery.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        ' The batch returns the identity value created by the insert through the @newcode output
        ' parameter.
        InsertQuery.Append(") values (").Append(Params.ToString()).Append("); set @newcode=@@identity")
        Params = Nothing

        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        ' Only rows whose PrimaryColumn value equals the row's own value are updated, so that
        ' column must identify the row.
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim SqlCon As SqlConnection = Nothing
        Dim UseTrans As Boolean = False

        If (IsNothing(DBTrans)) Then
            SqlCon = New SqlConnection(ConStr)
        Else
            SqlCon = DBTrans.Connection
            UseTrans = True
        End If


        Using SqlCmd As New SqlCommand("", SqlCon)
            Try
                ' Without a caller transaction, all row changes go into one local transaction, so
                ' either the whole table is written or nothing is. The ByRef DBTrans holds that
                ' transaction during the call and is set back to Nothing afterwards.
                If Not UseTrans Then
                    SqlCon.Open()
                    ' The local transaction is also stored in the ByRef DBTrans so that the nested
                    ' DeleteItem calls run on it and throw instead of returning Error_.
                    DBTrans = SqlCon.BeginTransaction()
                End If
                ' The one command is reused for every row, always on the transaction, whether it
                ' was passed in or made here.
                SqlCmd.Transaction = DBTrans

                ' Only Added, Modified and Deleted rows produce SQL; Unchanged and Detached rows
                ' are skipped.
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If (Row.RowState = DataRowState.Added) Then SqlCmd.CommandText = InsertQuery.ToString Else SqlCmd.CommandText = UpdateQuery.ToString
                            With SqlCmd.Parameters
                                ' Parameters are cleared for each row because the command is
                                ' shared and each row brings its own values.
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    ' Values are read from the DataRow by the column name from
                                    ' GetColumnName, so the DataTable's columns must carry exactly
                                    ' those names.
                                    .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If (Row.RowState = DataRowState.Added) Then
                                    ' Added rows get an output parameter for the new identity, and
                                    ' Modified rows get the key parameter for the WHERE clause.
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else : .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            SqlCmd.ExecuteNonQuery()
                            ' The new Serial is written back into the added row, so the caller's
                            ' table holds the database key after the call.
                            If (Row.RowState = DataRowState.Added) Then Row(GetColumnName(EnumColumns.Serial)) = SqlCmd.Parameters.Item("@newcode").Value

                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes from
                            ' the Original version. Inside the transaction DeleteItem throws on
                            ' failure, which aborts the whole loop.
                            DeleteItem(CType(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), Integer), DBTrans)

                    End Select
                Next

                If Not UseTrans Then
                    DBTrans.Commit()
                    SqlCon.Close()
                End If
                ResuFlag = True

            Catch ex As Exception
                LogError(ex, " ::CustomFieldsTemplates.UpdateDataTable")
                ResuFlag = False
                If UseTrans Then
                    ' With a caller transaction the error surfaces as a plain new Exception; the
                    ' caller must roll back.
                    Throw New Exception
                Else
                    ' Rolling back the local transaction undoes every row already written in this
                    ' call.
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                End If
            Finally
                ' Both the reset of DBTrans and the Dispose run only when the connection and
                ' transaction were made here, because the colon keeps them in the single-line If.
                If Not UseTrans Then DBTrans = Nothing : SqlCon.Dispose()
            End Try
        End Using
        ' Assigning to the function name sets the return value, which is True only when the loop
        ' and any local commit finished.
        UpdateDataTable = ResuFlag
    End Function
#End Region

#Region "GetListDataObj"
    ''' <summary>
    ''' Runs GetDataTable without a transaction and without random order, and turns each row of the
    ''' first table into a CustomFieldsTemplateInfo.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of [Criteria]), Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing, Optional ByVal ResultsCount As Int32 = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of CustomFieldsTemplateInfo)

        Dim CustomFieldsTemplateList As New List(Of CustomFieldsTemplateInfo)
        Try
            ' In paging mode the first table is the page; the count table is not read here.
            For Each dRow As DataRow In GetDataTable(Cols, Filters, RowNumber:=RowNumber, ResultsCount:=ResultsCount, SortColumns:=SortColumns, GroupBy:=GroupBy).Tables(0).Rows
                Dim CustomFieldsTemplateObj As New CustomFieldsTemplateInfo()
                ' Only the fields for the requested columns are filled; all other fields, Serial
                ' included, keep their defaults unless Serial is in Cols.
                For Each Col As EnumColumns In Cols
                    With CustomFieldsTemplateObj
                        Select Case Col
                            Case EnumColumns.Serial : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Serial = CInt(dRow(GetColumnName(Col)))
                            Case EnumColumns.Entitytype : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Entitytype = CInt(dRow(GetColumnName(Col)))
                            Case EnumColumns.Description : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Description = CStr(dRow(GetColumnName(Col)))
                            Case EnumColumns.Scode : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Scode = CInt(dRow(GetColumnName(Col)))
                            Case EnumColumns.Servernow : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Servernow = CDate(dRow(GetColumnName(Col)))
                            Case EnumColumns.Name : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Name = CStr(dRow(GetColumnName(Col)))
                            Case EnumColumns.Datatype : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Datatype = CInt(dRow(GetColumnName(Col)))
                            Case EnumColumns.Status : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Status = CInt(dRow(GetColumnName(Col)))
                            Case EnumColumns.Category : If Not IsDBNull(dRow(GetColumnName(Col))) Then .Category = CInt(dRow(GetColumnName(Col)))

                        End Select
                    End With
                Next
                CustomFieldsTemplateList.Add(CustomFieldsTemplateObj)
            Next
        Catch ex As Exception
            LogError(ex, " :: CustomFieldsTemplates.GetListDataObj")
            ' Any failure returns Nothing instead of a partial list; this includes a failed query
            ' whose DataSet has no tables, where Tables(0) throws.
            CustomFieldsTemplateList = Nothing
        End Try
        Return CustomFieldsTemplateList
    End Function
#End Region

#Region "GetObject"
    ''' <summary>
    ''' Only copies the arguments into a new object; nothing is read from or written to the
    ''' database, and the cache is not touched.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Int32, ByVal Entitytype As Int32, ByVal Description As String, ByVal Scode As Int32, ByVal Servernow As Date, ByVal Name As String, ByVal Datatype As Int32, ByVal Status As Int32, ByVal Category As Int32) As CustomFieldsTemplateInfo
        Dim CustomFieldsTemplateObj As New CustomFieldsTemplateInfo()
        With CustomFieldsTemplateObj
            .Serial = Serial
            .Entitytype = Entitytype
            .Description = Description
            .Scode = Scode
            .Servernow = Servernow
            .Name = Name
            .Datatype = Datatype
            .Status = Status
            .Category = Category
        End With
        Return CustomFieldsTemplateObj
    End Function
#End Region

#Region " Public Properties "
    ''' <summary>
    ''' Entitytype 
    ''' </summary>
    Default Public Property Entitytype(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' The cached value is returned only when the cached object holds Serial. Otherwise
            ' the record is loaded, and LoadItem then caches it by default.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Entitytype
            Return CheckLoaded(LoadItem(Serial), Serial).Entitytype
        End Get
        Set(ByVal Value As Int32)
            ' With UpdateDB False nothing is written and only the cache below can change; with
            ' True the database is written first.
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Entitytype)
                ' Serial is an Int32, so it is appended as a number while the new value stays a
                ' parameter; for Serial 12 the text is "Update CustomFieldsTemplates set
                ' [Entitytype]=@Entitytype where Serial=12".
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        ' Only a connection opened here is closed; a transaction's connection
                        ' stays open for the caller.
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        ' Both branches rethrow with the original exception kept as the inner
                        ' exception; only the no-transaction branch logs first.
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Entitytype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            ' The cache is updated only when the database update above succeeded or was skipped.
            If UpdateInternalObj Then
                ' Only a cache that already holds Serial is updated; otherwise the next read loads
                ' the record.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Entitytype = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Description 
    ''' </summary>
    Public Property Description(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' When another Serial is cached, the read goes through LoadItem, which replaces the
            ' cache, so reads that alternate between two Serials query the database each time.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Description
            Return CheckLoaded(LoadItem(Serial), Serial).Description
        End Get
        Set(ByVal Value As String)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Description)
                ' Same statement shape as Entitytype, with Description as the column and the
                ' parameter name.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    ' The value is sent as a parameter whose SQL type AddWithValue infers from the
                    ' String.
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The log tag names this property, so entries from the different
                            ' setters can be told apart.
                            LogError(ex, " ::CustomFieldsTemplates.Description")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' A cache that holds another Serial is left as it is.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Description = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Scode 
    ''' </summary>
    Public Property Scode(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' Served from the cache only when the cache holds this Serial; otherwise the row is
            ' loaded.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal Value As Int32)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Scode)
                ' The UPDATE has no row-count check, so a Serial with no row completes without an
                ' error.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            ' Inside a transaction the exception is wrapped and rethrown without
                            ' logging.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' Runs only after the UPDATE succeeded or was skipped, because a failure above
                ' rethrows before this point.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Servernow 
    ''' </summary>
    Public Property Servernow(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            ' A cached row whose Servernow was DBNull returns the default Date, not a null.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal Value As Date)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                ' Only Servernow is written here; SaveData does not send this column.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    ' A Date value is sent as a date-time parameter inferred by AddWithValue.
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache gets the same Date that was written, so later reads of this Serial
                ' return it without a query.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Name 
    ''' </summary>
    Public Property Name(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            ' Returns Name from the cache for this Serial, otherwise from a fresh LoadItem.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal Value As String)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Name)
                ' Brackets surround the column name in the SET part, while the Serial condition
                ' uses the bare name.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    ' The new Name travels as a parameter, so any text is stored as given.
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Name")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' With UpdateInternalObj False the cache keeps its old Name even after the
                ' database changed.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Datatype 
    ''' </summary>
    Public Property Datatype(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' Reads through the cache for this Serial; the Int32 comes from LoadItem's cast when
            ' the cache misses.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Datatype
            Return CheckLoaded(LoadItem(Serial), Serial).Datatype
        End Get
        Set(ByVal Value As Int32)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Datatype)
                ' For Serial 5 the text is "Update CustomFieldsTemplates set [Datatype]=@Datatype
                ' where Serial=5".
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Without a transaction the error is logged here and then rethrown.
                            LogError(ex, " ::CustomFieldsTemplates.Datatype")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Datatype = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Status 
    ''' </summary>
    Public Property Status(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' Served from the cache for this Serial, otherwise loaded from the database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal Value As Int32)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                ' Same single-column UPDATE pattern, keyed by the Serial literal.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Status")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' The cache is updated only for the Serial it already holds.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Category 
    ''' </summary>
    Public Property Category(ByVal Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Int32
        Get
            ' Served from the cache for this Serial, otherwise loaded from the database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Category
            Return CheckLoaded(LoadItem(Serial), Serial).Category
        End Get
        Set(ByVal Value As Int32)
            If (UpdateDB) Then
                Dim SqlQuery As New StringBuilder("Update CustomFieldsTemplates set ")
                Dim ColName As String = GetColumnName(EnumColumns.Category)
                ' Same single-column UPDATE pattern, with Category as the column and the parameter
                ' name.
                SqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim SqlCon As SqlConnection = Nothing
                Dim UseTrans As Boolean = False

                If (IsNothing(DBTrans)) Then
                    SqlCon = New SqlConnection(ConStr)
                Else
                    SqlCon = DBTrans.Connection
                    UseTrans = True
                End If

                Using SqlCmd As New SqlCommand(SqlQuery.ToString(), SqlCon)
                    SqlQuery = Nothing
                    SqlCmd.Parameters.AddWithValue("@" & ColName, Value)
                    Try
                        If UseTrans = True Then
                            SqlCmd.Transaction = DBTrans
                        Else
                            SqlCon.Open()
                        End If

                        SqlCmd.ExecuteNonQuery()
                        If Not UseTrans Then SqlCon.Close()
                    Catch ex As Exception
                        If UseTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::CustomFieldsTemplates.Category")
                            Throw New Exception(ex.Message, ex)
                        End If
                    Finally
                        If Not UseTrans Then SqlCon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' After UpdateDB False with UpdateInternalObj True, the cached Category differs
                ' from the stored one until the record is loaded again.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Category = Value
            End If
        End Set
    End Property
#End Region

#Region "Get Column Name"

    ''' <summary>
    ''' Maps each member to the column name used in SQL text, parameter names and DataRow lookups;
    ''' the names are the member names as written.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Entitytype : Return "Entitytype"
            Case EnumColumns.Description : Return "Description"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Servernow : Return "Servernow"
            Case EnumColumns.Name : Return "Name"
            Case EnumColumns.Datatype : Return "Datatype"
            Case EnumColumns.Status : Return "Status"
            Case EnumColumns.Category : Return "Category"

            ' An empty name lets Getfilters build a condition with no column.
            Case EnumColumns.NoColumnName : Return ""
            Case Else
                ' Reached only by values outside the named members; Enum.ToString then gives the
                ' number as text, for example "42".
                Return Col.ToString()
        End Select
    End Function

#End Region

#Region " Private Methods "

    ''' <summary>
    ''' This Method is used for getting the sort clause
    ''' </summary>
    ''' <param name="SortCols">list of columns which will be sorted and flags to determine if each of these columns will be sorted ascending or descending</param>
    ''' <param name="RandomResults">a flag to determine if a random order is required or not</param>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        ' For Name descending and then Serial, the result is " order by [Name] desc,[Serial]";
        ' with no columns and no random order it is an empty string.
        Dim SortQuery As New StringBuilder()
        With SortQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Item As SortColumn In SortCols
                    ' IIf evaluates both of its branches and returns an Object, which Append
                    ' writes as text here.
                    .Append("[").Append(GetColumnName(Item.Column)).Append("]").Append(IIf(Item.IsDesc, " desc", "")).Append(",")
                Next
                ' Removes the comma after the last column.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If SortQuery.Length > 0 Then
                    ' With sort columns, newid() is added as a last key, so rows that tie on the
                    ' columns come in random order; alone, it orders the rows wholly at random.
                    .Append(",").Append("newid()")
                Else : .Append(" order by newid() ")
                End If
            End If
        End With

        Return SortQuery.ToString()
    End Function

    ''' <summary>
    ''' Writes the conditions in list order into one string that starts with a joining word, to
    ''' follow "where Serial&lt;&gt;0 " in GetDataTable; values that need parameters are added to
    ''' PList. An empty or Nothing list gives an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim FilterStr As New StringBuilder()
        If Not IsNothing(Filters) Then
            ' SqlQry and FilterStr are the same builder, so text appended through either one ends
            ' up in the result.
            Dim SqlQry As StringBuilder = FilterStr
            Dim IfRangeCheckPos As Boolean = True

            For Each Item As Criteria In Filters
                ' Every criterion counts as active until a disabled range says otherwise.
                IfRangeCheckPos = True

                If Item.DataType = EnumDataType.RangeValues Then
                    If Not IsNothing(Item.KeyValue) Then
                        Dim TempRange As RangeInfo = CType(Item.KeyValue, RangeInfo)
                        ' A range with Enable False is skipped whole, including its joining word
                        ' and brackets, so brackets placed on such a criterion are dropped too.
                        IfRangeCheckPos = TempRange.Enable
                    End If
                End If

                If IfRangeCheckPos Then

                    Select Case Item.ConditionType
                        ' The joining word comes first, so even the first criterion is joined to
                        ' the fixed Serial<>0 condition.
                        Case EnumCondition_And_Or.And_ : SqlQry.Append(" and ")
                        Case EnumCondition_And_Or.OR_ : SqlQry.Append(" or ")
                        Case EnumCondition_And_Or.Empty_ ' Do Nothing
                    End Select
                    Select Case Item.Position
                        Case EnumConditionPosition.OpenBracket : SqlQry.Append("(")
                        Case Else ' Do Nothing
                    End Select

                    ' For Contains the condition takes the shape of GetOperation's text, then "(",
                    ' the column, ", ", the search parameter and ")".
                    If Item.Operation = EnumOperation.Contains Then SqlQry.Append(GetOperation(Item.Operation)).Append("(")

                    Select Case Item.ColName
                        Case EnumColumns.NoColumnName : ' Do Nothing
                        Case Else
                            SqlQry.Append(GetColumnName(Item.ColName))
                    End Select

                    Select Case Item.Operation
                        Case EnumOperation.Contains : SqlQry.Append(", ")
                        Case EnumOperation.NO_Operation ' Do Nothing
                        ' Every other operation puts the text from GetOperation between the column
                        ' and the value; NO_Operation puts nothing there.
                        Case Else : SqlQry.Append(GetOperation(Item.Operation))
                    End Select

                    Select Case Item.DataType
                        Case EnumDataType.Txt
                            Select Case Item.Operation
                                ' Text values become numbered parameters, for example
                                ' @FilterValue0. A Contains value is first turned into a search
                                ' expression by GetSearchQuery.
                                Case EnumOperation.Contains : SqlQry.Append(AddFilterParameter(GetSearchQuery(Item.KeyValue.ToString(), Item.ContainsType), PList))
                                Case Else : SqlQry.Append(AddFilterParameter(Item.KeyValue.ToString(), PList))
                            End Select
                        ' The list is turned into SQL text by GetSerialsStrFromList and written
                        ' into the query, not passed as a parameter.
                        Case EnumDataType.ListOfInteger : SqlQry.Append(GetSerialsStrFromList(CType(Item.KeyValue, List(Of Integer))))
                        ' Integers are written into the SQL as literals after the cast; the cast
                        ' fails for values that cannot become an Integer.
                        Case EnumDataType.Int : SqlQry.Append(CType(Item.KeyValue, Integer))
                        Case EnumDataType.RangeValues
                            If IfRangeCheckPos Then
                                With CType(Item.KeyValue, RangeInfo)
                                    ' A range becomes two parameters joined by " And ", for
                                    ' example "@FilterValue0 And @FilterValue1" when no earlier
                                    ' parameters exist.
                                    FilterStr.Append(AddFilterParameter(.FromValue, PList)).Append(" And ").Append(AddFilterParameter(.ToValue, PList))
                                End With
                            End If
                        Case EnumDataType.No_DATA ' Do Nothing
                        ' Any other data type goes in as one parameter with the value as given.
                        Case Else : SqlQry.Append(AddFilterParameter(Item.KeyValue, PList))
                    End Select

                    Select Case Item.Operation
                        ' Closes the bracket opened before the column in the Contains shape.
                        Case EnumOperation.Contains : SqlQry.Append(")")
                    End Select

                    Select Case Item.Position
                        ' A closing bracket comes after the whole condition; an opening one was
                        ' placed after its joining word.
                        Case EnumConditionPosition.CloseBracket : SqlQry.Append(")")
                    End Select
                End If
            Next
        End If
        Return FilterStr.ToString()
    End Function

    Private Function AddFilterParameter(ByVal Value As Object, ByRef PList As List(Of SqlParameter)) As String
        ' The name takes its number from the list size, so parameters are numbered 0, 1, 2 in the
        ' order added; the third one is @FilterValue2.
        Dim ParamName As String = "@FilterValue" & PList.Count.ToString()
        Dim Param As New SqlParameter()
        Param.ParameterName = ParamName
        ' Nothing is stored as DBNull.Value, so the parameter is sent as a SQL NULL.
        Param.Value = If(Value, DBNull.Value)
        PList.Add(Param)
        Return ParamName
    End Function

    ''' <summary>
    ''' Prepare a Search Qry In English From Given String 
    ''' </summary>
    ''' <param name="Str">String That Search Qry Will Create From</param>
    ''' <param name="ContainsType">Decide if Search Qry Include Operator (And , Or) Beteen Each Search Key (Work With Contains Operator Only)</param>
    ''' <returns>Search Qry in English</returns>
    ''' <remarks></remarks>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' Builds the search text for a Contains filter from space-separated words, joined by " And
        ' " or " Or " as ContainsType says; for example "red car" with OR_ gives "red Or car".
        Dim SearchQry As New StringBuilder()
        ' Splits on spaces, dropping the empty words of repeated spaces. With Empty_ as
        ' ContainsType, the words are joined with nothing between them.
        Dim Searchkeys As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim WithNear As Boolean = False
        With SearchQry
            While i < Searchkeys.Length
                If i <> 0 Then
                    ' A token with an odd number of double quotes toggles near mode. Until the closing quote,
                    ' words are joined with " near " instead of And or Or. Example: "\"big red\"
                    ' car" gives "\"big near red\" And car".
                    If WithNear Then
                        ' A token made of just a double quote gets no " near " before or after it,
                        ' so a quote standing alone by spaces is joined directly to its neighbour.
                        If Not Searchkeys(i - 1) = """" And Not Searchkeys(i) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' Subtracting the length without quotes gives the number of double quotes in the
                ' token; an odd count opens or closes near mode, while "\"big\"", with two, leaves
                ' it unchanged.
                If (Searchkeys(i).Length - Searchkeys(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If WithNear Then
                        WithNear = False
                    Else
                        WithNear = True
                    End If
                End If
                ' The token goes in unchanged, quotes included; only the separators between tokens
                ' are added here.
                SearchQry.Append(Searchkeys(i))
                i += 1
            End While
        End With
        Return SearchQry.ToString()
    End Function

    ''' <summary>
    ''' Strip Noise Words From Given String
    ''' </summary>
    ''' <param name="s">String That Will Ignore Noise Words From It</param>
    ''' <returns>String After Remove Noise Words From It</returns>
    ''' <remarks></remarks>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Matches any listed word, digit or single letter as a whole word, with at most one
        ' whitespace character on each side, so that the separator goes with the word.
        Dim sw As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        ' Each match becomes one space, case-insensitively; for example "The Big Car" first
        ' becomes " Big Car".
        Dim tmp As String = Regex.Replace(s, sw, " ", RegexOptions.IgnoreCase)
        ' Collapsing runs of whitespace and trimming then give "Big Car" for that example.
        tmp = Regex.Replace(tmp, "\s+", " ")
        Return tmp.Trim()
    End Function

#End Region
#Region " IDisposable Support "

    ''' <summary>
    ''' Records that Dispose already ran; the only state released is the cached record.
    ''' </summary>
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            ' Clearing the cache is all that disposal does; connections are made and disposed
            ' inside each method, never held by the instance.
            Me.DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub


    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' No finalizer is declared in this class, so the call only tells the runtime that no
        ' finalization is needed for this object.
        GC.SuppressFinalize(Me)
    End Sub

#End Region
End Class
