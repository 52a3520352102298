' Reads and writes rows of the Pics table, where each row holds a large picture (Picx), a small
' picture and integer Category, Keycode and Status values keyed by the Serial column, which the
' inserts read back through @@identity. Every SQL builder gets its column names from
' GetColumnName. GetDataTable turns Criteria and SortColumn lists into a select through Getfilters
' and GetSortQuery, and GetListDataObj and the filter-based DeleteSomeItems are built on it.
' Writers take an optional SqlTransaction: without one they open, close and dispose their own
' connection. With one, they run on its connection, and all but SaveData throw on failure so the
' caller can roll back. LoadItem caches one row in DataObj, which the indexed column properties
' read from and write through to.
Imports System.Data.SqlClient
Imports System.IO
Imports System.Text
Imports SoftexEngine2013
Imports Telerik.Reporting
Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports System.Drawing

''' <summary>
''' One instance can work on any number of rows, but its cache holds at most one PicInfo at a time,
''' the one set by the last LoadItem call that asked to update it.
''' </summary>
Public Class Pics_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' Each member but NoColumnName maps in GetColumnName to the column of the same name.
    ''' NoColumnName maps to an empty string, which lets a filter in Getfilters be written with no
    ''' column in front of its operation.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Picx
        Category
        Keycode
        Status
        Smallpic
        NoColumnName
    End Enum
    
    ''' <summary>
    ''' Result of DeleteItem. Error_ is its starting value and is only replaced by Success once the
    ''' delete statement has run.
    ''' </summary>
    Public Enum EnumDeletePic
        Error_
        Success
    End Enum

    Public Enum EnumPicCategory
        ItemsPics
    End Enum

    ''' <summary>
    ''' One Pics row. Fields whose column was DB null, or was not selected in GetListDataObj, keep
    ''' their defaults: 0 for the integers and Nothing for the byte arrays.
    ''' </summary>
    Public Class PicInfo
        Public Serial As Integer
        Public Picx As Byte()
        Public Category As Integer
        Public Keycode As Integer
        Public Status As Integer
        Public Smallpic As Byte()
    End Class

    ''' <summary>
    ''' One condition in the where clause built by Getfilters. The filters are written in list
    ''' order, and their ConditionType and Position values let them be chained with and/or and
    ''' grouped in brackets.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' How KeyValue is read depends on DataType in Getfilters: ToString for Txt, CInt for Int,
        ''' a RangeInfo for RangeValues, GetSerialsStrFromList for ListOfInteger, and a raw
        ''' parameter value for the remaining types.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        ''' <summary>
        ''' Written before the condition: And_ as " and ", OR_ as " or ", Empty_ as nothing.
        ''' GetDataTable always starts the where clause with Serial&lt;&gt;0, so the first filter
        ''' normally needs And_ or OR_ to join it.
        ''' </summary>
        Public ConditionType As EnumCondition_And_Or
        ''' <summary>
        ''' OpenBracket writes "(" after the and/or joiner and CloseBracket writes ")" after the
        ''' condition. A filter with And_ and OpenBracket followed by one with OR_ and CloseBracket
        ''' gives " and (A or B)".
        ''' </summary>
        Public Position As EnumConditionPosition
        ''' <summary>
        ''' Only read for Txt filters with the Contains operation, where it picks how GetSearchQuery
        ''' joins the words of the search text.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub
        ''' <summary>
        ''' The optional arguments default to an And_ joiner, no brackets and And_ word joining,
        ''' which is the plain "and column op value" case.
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
    ''' One entry of an order by list built by GetSortQuery. The column is written bracketed and
    ''' followed by " desc" when IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False ' 0 ==asc, 1=desc
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
    
    ''' <summary>
    ''' Last row loaded by LoadItem with UpdateInternalObj True. It is Nothing after a failed load,
    ''' and a PicInfo with Serial 0 after a load that found no row, so a later lookup by a nonzero
    ''' Serial will not match it.
    ''' </summary>
    Private DataObj As PicInfo = Nothing
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub
    ''' <summary>
    ''' Returns a new PicInfo filled from the row with this Serial. If no row matches, every field
    ''' keeps its default, including Serial 0. If the query throws, the error is logged and Nothing
    ''' is returned.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As PicInfo
        Dim Pic As New PicInfo
        Using SQLCon As New SqlConnection(ConStr)
            ' The select takes all columns, and each value is then read by the name GetColumnName
            ' gives, so the Pics table must keep those column names.
            Using SQLCmd As New SqlCommand("select * from [Pics] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", SQLCon)
                SQLCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    SQLCon.Open()
                    Dim SQLReader As SqlDataReader = SQLCmd.ExecuteReader
                    If SQLReader.Read Then
                        ' Serial is set from the argument only when a row was read, which is how
                        ' callers can tell a missing row (Serial 0) from a found one.
                        Pic.Serial = Serial
                        ' Null columns are skipped, leaving Nothing for the byte arrays and 0 for
                        ' the integers.
                        If Not IsDBNull(SQLReader(GetColumnName(EnumColumns.Picx))) Then Pic.Picx = SQLReader(GetColumnName(EnumColumns.Picx))
                        If Not IsDBNull(SQLReader(GetColumnName(EnumColumns.Category))) Then Pic.Category = SQLReader(GetColumnName(EnumColumns.Category))
                        If Not IsDBNull(SQLReader(GetColumnName(EnumColumns.Keycode))) Then Pic.Keycode = SQLReader(GetColumnName(EnumColumns.Keycode))
                        If Not IsDBNull(SQLReader(GetColumnName(EnumColumns.Status))) Then Pic.Status = SQLReader(GetColumnName(EnumColumns.Status))
                        If Not IsDBNull(SQLReader(GetColumnName(EnumColumns.Smallpic))) Then Pic.Smallpic = SQLReader(GetColumnName(EnumColumns.Smallpic))
                    End If
                    ' The reader is closed before the connection. This path is not reached after
                    ' an exception, and the Using blocks then close the connection.
                    SQLReader.Close()
                    SQLReader = Nothing
                    SQLCon.Close()
                Catch ex As Exception
                    LogError(ex, " :: Pics.LoadItem")
                    ' A failed load returns Nothing rather than a partly filled object, so callers
                    ' must check for it.
                    Pic = Nothing
                End Try
            End Using
        End Using
        ' The cache is replaced even by Nothing or by an empty PicInfo, which drops whatever row
        ' it held before.
        If UpdateInternalObj Then DataObj = Pic
        Return Pic
    End Function

    ''' <summary>
    ''' Inserts when Serial is 0 and otherwise updates the row with that Serial. The SaveResult
    ''' carries the new or existing Serial on success and 0 on any failure. Errors are logged and
    ''' reported in the result, not thrown, even when a caller transaction is given.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Picx() As Byte, ByVal Category As Integer, ByVal Keycode As Integer, ByVal Status As Integer, ByVal Smallpic() As Byte, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim SaveStatus As New SaveResult
        Dim Sqlcon As SqlConnection = Nothing
        Dim SQLCmd As StringBuilder
        Dim DBTransEnable As Boolean = False
        ' With no transaction this method owns the connection and disposes it in Finally. With
        ' one, the connection belongs to the caller and is neither opened nor closed here.
        If IsNothing(DBTrans) Then
            Sqlcon = New SqlConnection(ConStr)
        Else
            Sqlcon = DBTrans.Connection
            DBTransEnable = True
        End If
        SQLCmd = New StringBuilder
        If Serial = 0 Then
        ' The insert and the identity read run as one batch, so @newcode comes back through the
        ' output parameter after a single ExecuteNonQuery.
        SQLCmd.Append("Insert Into Pics ([").Append(GetColumnName(EnumColumns.Picx)).Append("],[").Append(GetColumnName(EnumColumns.Category)).Append("],[").Append(GetColumnName(EnumColumns.Keycode)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Smallpic)).Append("]) Values (@Picx,@Category,@Keycode,@Status,@Smallpic)" & " set @newcode=@@identity") 'option
        Else
        ' Every column but Serial is overwritten, so an update needs all five values, not only the
        ' changed ones. The where clause names Serial directly, while its parameter name comes
        ' from GetColumnName, and the two agree because that returns "Serial".
        SQLCmd.Append("UPDATE Pics SET [").Append(GetColumnName(EnumColumns.Picx)).Append("]= @Picx,[").Append(GetColumnName(EnumColumns.Category)).Append("]= @Category,[").Append(GetColumnName(EnumColumns.Keycode)).Append("]= @Keycode,[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status,[").Append(GetColumnName(EnumColumns.Smallpic)).Append("]= @Smallpic where Serial=@Serial") 'option
        End If
        Using SQLSelectcmd As New SqlCommand(SQLCmd.ToString, Sqlcon)
            SQLCmd = Nothing
            SQLSelectcmd.CommandType = CommandType.Text
            With SQLSelectcmd.Parameters
                ' Both statements get the same parameter set. The insert ignores @Serial and the
                ' update never sets @newcode.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Picx), Picx)
                .AddWithValue("@" & GetColumnName(EnumColumns.Category), Category)
                .AddWithValue("@" & GetColumnName(EnumColumns.Keycode), Keycode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Smallpic), Smallpic)
                ' @newcode is typed as int, and it is read back only when the statement was an
                ' insert.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output 'option serial
            End With
            If DBTransEnable Then SQLSelectcmd.Transaction = DBTrans
            Try
                If Not DBTransEnable Then Sqlcon.Open()
                SQLSelectcmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Example: inserting a row that is given identity 57 leaves 57 in @newcode, so
                    ' Finish receives 57 where the caller passed 0.
                    Serial = SQLSelectcmd.Parameters("@newcode").Value 'option
                End If
                If Not DBTransEnable Then Sqlcon.Close()
                SaveStatus.Finish(Serial, Result.Success, "")
            Catch sqlEx As SqlException
                LogError(sqlEx, " ::Pics.SaveData")
                ' SQL error number 2601 is reported as SavedBefore, and every other SQL error as
                ' Error_. Both report Serial 0.
                If sqlEx.Number = 2601 Then 'option
                    SaveStatus.Finish(0, Result.SavedBefore, "")
                Else
                    SaveStatus.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Pics.SaveData")
                SaveStatus.Finish(0, Result.Error_, "")
            Finally
                ' The connection is disposed only when this call created it. With a caller
                ' transaction the connection stays open for later statements.
                If Not DBTransEnable Then Sqlcon.Dispose()
            End Try
        End Using
        Return SaveStatus
    End Function

    ''' <summary>
    ''' Deletes the row with this Serial. Success means the statement ran, not that a row existed,
    ''' since the affected count is not checked. Without a transaction a failure returns Error_.
    ''' With one, it logs and throws so the caller's rollback path runs.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeletePic
        Dim RetVal As EnumDeletePic = EnumDeletePic.Error_ ' default
        Dim Sqlcon As SqlConnection = Nothing
        Dim DBTransEnable As Boolean = False
        If IsNothing(DBTrans) Then
            Sqlcon = New SqlConnection(ConStr)
        Else
            Sqlcon = DBTrans.Connection
            DBTransEnable = True
        End If
        ' The statement names the Serial column directly rather than through GetColumnName.
        Using SQLDelCmd As New SqlCommand("DELETE FROM Pics WHERE Serial=@Serial", Sqlcon)
            SQLDelCmd.CommandType = CommandType.Text
            With SQLDelCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If DBTransEnable Then
                    SQLDelCmd.Transaction = DBTrans
                Else
                    Sqlcon.Open()
                End If
                SQLDelCmd.ExecuteNonQuery()
                If Not DBTransEnable Then Sqlcon.Close()
                RetVal = EnumDeletePic.Success
            Catch ex As Exception
                LogError(ex, " ::Pics.DeleteItem")
                If DBTransEnable Then
                    ' The new exception carries no message or inner exception; the original error
                    ' is only in the log written just above.
                    Throw New Exception 'option
                Else
                    RetVal = EnumDeletePic.Error_
                End If
            Finally
                If Not DBTransEnable Then Sqlcon.Dispose()
            End Try
        End Using
        Return RetVal
    End Function

    ''' <summary>
    ''' Deletes every Serial in the list inside one transaction, so either all the deletes are kept
    ''' or, on any failure, none are. An empty list commits an empty transaction and returns True. A
    ''' duplicate id deletes nothing the second time, yet DeleteItem still reports Success.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetVal As Boolean = False
        Dim Sqlcon As SqlConnection = Nothing
        Dim DBTransEnable As Boolean = False
        If IsNothing(DBTrans) Then
            Sqlcon = New SqlConnection(ConStr)
        Else
            Sqlcon = DBTrans.Connection
            DBTransEnable = True
        End If
        Try
            If Not DBTransEnable Then
                Sqlcon.Open()
                ' With no caller transaction, this method starts its own and stores it in the ByRef
                ' DBTrans during the call. It is set back to Nothing once committed or rolled back.
                DBTrans = Sqlcon.BeginTransaction
            End If
            ' A Nothing list throws here, which lands in the Catch and rolls back. Since
            ' DeleteItem always gets a transaction from this loop, its failures arrive as
            ' exceptions rather than as Error_.
            For Each ID As Integer In Serials
                If DeleteItem(ID, DBTrans) <> EnumDeletePic.Success Then
                    Throw New Exception
                End If
            Next
            If Not DBTransEnable Then
                ' The transaction is committed and the ByRef cleared before the connection closes.
                ' This leaves the caller's variable as Nothing again after a call in which it
                ' passed none.
                DBTrans.Commit()
                DBTrans = Nothing
                Sqlcon.Close()
            End If
            RetVal = True
        Catch ex As Exception
            LogError(ex, " ::Pics.DeleteSomeItems")
            RetVal = False
            ' With a caller transaction nothing is rolled back here. A bare exception is thrown so
            ' the caller decides.
            If DBTransEnable Then
                Throw New Exception
            Else
                ' DBTrans can still be Nothing here if opening the connection failed before
                ' BeginTransaction.
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Sqlcon.Dispose()
            End If
        End Try
        Return RetVal
    End Function

    ''' <summary>
    ''' Selects the Serials that match the filters through GetDataTable and deletes them with the
    ''' list overload. Filters of Nothing add no conditions, so every row with a nonzero Serial is
    ''' deleted. No matches gives an empty list and True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetVal As Boolean = False
        Dim Columns As New List(Of EnumColumns)
        Columns.Add(EnumColumns.Serial)
        Dim L As New List(Of Integer)
        ' The empty arguments leave RowNumber, ResultsCount, SortColumns, RandomResults and
        ' GroupBy at their defaults, so this is a plain, unsorted select of Serial.
        Dim Ds As DataSet = GetDataTable(Columns, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet with no tables when it swallowed an error, which happens
        ' only when no transaction was passed.
        If Ds.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Ds.Tables(0).Rows
            L.Add(Row.Item(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(L, DBTrans) Then RetVal = True
        Return RetVal
    End Function

    ''' <summary>
    ''' Builds and runs one select on Pics. Without paging it is "select [top N] cols from [Pics]
    ''' where Serial&lt;&gt;0 filters [group by] [order by]". With RowNumber enabled it returns two
    ''' tables: the numbered page, and a one-row count of every matching row in a RowsCount column.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim SQLCmd As New StringBuilder
        Dim SQLParamList As New List(Of SqlParameter)
        Dim FilterQuery As String

        ' Paging is only on when a RangeInfo is given and its Enable is True. Otherwise RowNumber
        ' is ignored.
        Dim IsRowNumber As Boolean = False
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            IsRowNumber = True
        End If

        With SQLCmd ' start Query
            If IsRowNumber Then
                ' The page is cut from a common table expression named tbl, which adds a RowNumber
                ' column to the filtered rows.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' In plain mode top goes right after select. In paged mode it is applied to the
                ' outer select instead, so it limits rows within the page.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            ' Column names are written unbracketed, each followed by a comma. Plain mode strips
            ' the last comma, while paged mode keeps it to separate Row_number.
            For Each Column As EnumColumns In Cols
                .Append(GetColumnName(Column)).Append(",")
            Next
            If IsRowNumber Then
                .Append("Row_number() over ( order by ")
                Dim SortColMatch As Boolean = True
                If Not IsNothing(SortColumns) AndAlso SortColumns.Count > 0 Then
                    ' GetSortQuery returns " order by ..." and the prefix is cut off so the list
                    ' can sit inside over(). Example: Status descending gives "over ( order by
                    ' [Status] desc)". With RandomResults, ",newid()" follows, which shuffles
                    ' ties.
                    .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    SortColMatch = False
                End If
                If Not SortColMatch Then
                    ' With no sort columns, rows are numbered by serial so that paging has a stable
                    ' order, unless a group by leaves serial out.
                    Dim ColumnNames() As String = System.Enum.GetNames(GetType(EnumColumns))
                    For I As Integer = 0 To ColumnNames.Length - 1
                        ' Serial is a member of EnumColumns, so this loop fails to match only when
                        ' GroupBy is non-empty and does not contain Serial.
                        If ColumnNames(I).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortColMatch = True
                            Exit For
                        End If
                    Next
                    If Not SortColMatch Then
                        ' In that case the first requested column orders the numbering, so Cols
                        ' must hold at least one column.
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                ' The alias is the name callers use to read the row number, and the name the outer
                ' query filters and orders by.
                .Append(") as 'RowNumber'")
            Else
                .Remove(.Length - 1, 1)
            End If
            ' The fixed Serial<>0 condition gives every filter something to join to with its
            ' leading " and " or " or ". It also means rows whose Serial is 0 are never returned.
            .Append(" From [Pics] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            ' Getfilters adds the SQL text here and puts its parameters into SQLParamList, which
            ' are later attached to the command in the same order.
            .Append(Getfilters(Filters, SQLParamList))

            ' SQL Server requires every selected column that is not aggregated to be in the group
            ' by list, so Cols and GroupBy must agree.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each Column As EnumColumns In GroupBy
                    .Append(GetColumnName(Column)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not IsRowNumber Then
                ' In plain mode any sort comes last. In paged mode the sort already sits inside
                ' over(), and the outer query orders by RowNumber.
                .Append(GetSortQuery(SortColumns, RandomResults)) 'option
            Else
                .Append(")select ")
                ' Snapshot of the whole CTE up to ")select ", reused below to run a second query
                ' over the same filtered rows.
                FilterQuery = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' between includes both ends. Example: From 11 and To 20 give rows 11 to 20,
                    ' ten rows.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' Example with Cols Serial and Status and no sort: "with tbl as (select
                ' Serial,Status,Row_number() over ( order by serial) as 'RowNumber' From [Pics]
                ' where Serial<>0 )select  * from tbl where RowNumber between 11 and 20 order by
                ' RowNumber;with tbl as (…)select  count(*) as RowsCount from tbl".
                .Append(";").Append(FilterQuery).Append(" count(*) as RowsCount from tbl")
                FilterQuery = Nothing
            End If

        End With ' end Query 
        Dim ds As DataSet = New DataSet("D")
        Dim SQLCon As SqlConnection = Nothing
        ' The connection is never opened here. SqlDataAdapter.Fill opens a closed connection and
        ' closes it again, and it leaves the caller's open transaction connection as it was.
        If IsNothing(DBTrans) Then
            SQLCon = New SqlConnection(ConStr)
        Else
            SQLCon = DBTrans.Connection
        End If
        Using SqlSelectcmd As New SqlCommand(SQLCmd.ToString, SQLCon)
            SQLCmd = Nothing
            ' Start Add Filters
            If SQLParamList.Count > 0 Then
                For Each Prm As SqlParameter In SQLParamList
                    SqlSelectcmd.Parameters.Add(Prm)
                Next
                SQLParamList.Clear()
            End If
            SQLParamList = Nothing
            ' end Add filters
            If Not IsNothing(DBTrans) Then SqlSelectcmd.Transaction = DBTrans
            Using Da As New SqlDataAdapter(SqlSelectcmd)
                Try
                    ' Fill makes one table per result set. The renaming gives d0 for the rows and,
                    ' in paged mode, d1 for the count.
                    Da.Fill(ds)
                    For I As Integer = 0 To ds.Tables.Count - 1
                        ds.Tables(I).TableName = "d" & I
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Pics.GetDataTable")
                    ' Without a transaction the error is only logged and an empty DataSet is
                    ' returned. With one, it is rethrown with the full exception text as its
                    ' message so the caller can roll back.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable to Pics in one transaction. Added rows are
    ''' inserted, Modified rows are updated by PrimaryColumn, Deleted rows go through DeleteItem,
    ''' and Unchanged or Detached rows are skipped. Row states are not accepted afterwards, so the
    ''' table still shows its changes.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetVal As Boolean = False
        ' Example: Columns Category and Status with PrimaryColumn Serial give "Insert Into Pics
        ' ([Category],[Status]) values (@Category,@Status); set @newcode=@@identity" and "Update
        ' Pics set Category=@Category,Status=@Status where Serial=@Serial".
        Dim SQLCmd As New StringBuilder("Insert Into Pics (")
        Dim SQLCmdUpdate As New StringBuilder("Update Pics set ")
        Dim SQLParString As New StringBuilder
        For Each Column As EnumColumns In Columns
            SQLCmd.Append("[").Append(GetColumnName(Column)).Append("]").Append(",")
            If SQLParString.Length <> 0 Then SQLParString.Append(",")
            SQLParString.Append("@").Append(GetColumnName(Column))
            SQLCmdUpdate.Append(GetColumnName(Column)).Append("=@").Append(GetColumnName(Column)).Append(",")
        Next
        SQLCmd.Remove(SQLCmd.Length - 1, 1)
        SQLCmd.Append(") values (").Append(SQLParString.ToString).Append("); set @newcode=@@identity")
        SQLParString = Nothing
        SQLCmdUpdate.Remove(SQLCmdUpdate.Length - 1, 1)
        SQLCmdUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim Sqlcon As SqlConnection = Nothing
        Dim DBTransEnable As Boolean = False
        If IsNothing(DBTrans) Then
            Sqlcon = New SqlConnection(ConStr)
        Else
            Sqlcon = DBTrans.Connection
            DBTransEnable = True
        End If
        Using SqlCmdObj As New SqlCommand("", Sqlcon)
            Try
                If Not DBTransEnable Then
                    Sqlcon.Open()
                    ' As in DeleteSomeItems, the transaction this call starts is stored in the
                    ' ByRef DBTrans and cleared after commit or rollback.
                    DBTrans = Sqlcon.BeginTransaction
                End If
                SqlCmdObj.Transaction = DBTrans
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                SqlCmdObj.CommandText = SQLCmd.ToString
                            Else
                                SqlCmdObj.CommandText = SQLCmdUpdate.ToString
                            End If
                            With SqlCmdObj.Parameters
                                ' One command object is reused for every row, so its parameters
                                ' are cleared and rebuilt each time.
                                .Clear()
                                For Each Column As EnumColumns In Columns
                                    ' Values are read by column name from the row's current
                                    ' version, so the DataTable's column names must match
                                    ' GetColumnName.
                                    .AddWithValue("@" & GetColumnName(Column), Row(GetColumnName(Column)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output 'option serial
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            SqlCmdObj.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' The new identity is written back into the row's Serial column,
                                ' which the table must therefore contain even when Serial is not
                                ' among Columns.
                                Row(GetColumnName(EnumColumns.Serial)) = SqlCmdObj.Parameters("@newcode").Value 'option
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes
                            ' from the original version. DeleteItem always gets a transaction
                            ' here, so its failures throw into the Catch below.
                            DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                If Not DBTransEnable Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Sqlcon.Close()
                End If
                RetVal = True
            Catch ex As Exception
                LogError(ex, " ::Pics.UpdateDataTable")
                RetVal = False
                If DBTransEnable Then
                    ' With a caller transaction nothing is rolled back here. The thrown exception
                    ' leaves that to the caller.
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Sqlcon.Dispose()
                End If
            End Try
        End Using
        Return RetVal
    End Function

    ''' <summary>
    ''' Maps the rows of GetDataTable's first table into PicInfo objects, setting only the fields
    ''' named in Cols. If GetDataTable returns no tables, Tables(0) throws, and the Catch returns
    ''' Nothing, so Nothing means failure and an empty list means no matches.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of PicInfo)
        Dim Lst As New List(Of PicInfo)
        Try
            ' RandomResults is passed empty, so it stays False. In paged mode Tables(0) is the
            ' page itself, and the RowsCount table is not read.
            For Each Row As System.Data.DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns,, GroupBy).Tables(0).Rows
                Dim ObjInfo As New PicInfo
                ' The loop runs over the requested columns rather than the row's columns, so each
                ' name in Cols must appear in the result.
                For Each Column As EnumColumns In Cols
                    Select Case Column
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Serial = Row(GetColumnName(Column))
                        Case EnumColumns.Picx
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Picx = Row(GetColumnName(Column))
                        Case EnumColumns.Category
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Category = Row(GetColumnName(Column))
                        Case EnumColumns.Keycode
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Keycode = Row(GetColumnName(Column))
                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Status = Row(GetColumnName(Column))
                        Case EnumColumns.Smallpic
                            If Not IsDBNull(Row(GetColumnName(Column))) Then ObjInfo.Smallpic = Row(GetColumnName(Column))
                    End Select
                Next
                Lst.Add(ObjInfo)
            Next
        Catch ex As Exception
            LogError(ex, " :: Pics.GetListDataObj")
            Lst = Nothing
        End Try
        Return Lst
    End Function

    ''' <summary>
    ''' Builds a PicInfo from the arguments without touching the database or the DataObj cache.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Picx() As Byte, ByVal Category As Integer, ByVal Keycode As Integer, ByVal Status As Integer, ByVal Smallpic() As Byte) As PicInfo
        Dim Pic As New PicInfo
        With Pic
            .Serial = Serial
            .Picx = Picx
            .Category = Category
            .Keycode = Keycode
            .Status = Status
            .Smallpic = Smallpic
        End With
        Return Pic
    End Function

    ' start Propert For Picx 
#Region "Properties"
    ''' <summary>
    ''' The getters return the cached DataObj when it holds the Serial argument. Otherwise they
    ''' call LoadItem(Serial), which also caches that record.
    ''' </summary>
    Default Public Property Picx(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Byte()
        Get
            ' Default makes this the indexer, so pics(5) reads Picx of Serial 5. When the row is
            ' missing, LoadItem caches a PicInfo with Serial 0, so each later get reloads from the
            ' database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Picx
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Picx
            End If
        End Get
        Set(ByVal Value As Byte())
            ' With UpdateDB False only the cache is touched, which lets callers change the cached
            ' copy without writing.
            Dim PropName As String
            If UpdateDB Then
                Dim SQLCmd As New StringBuilder("Update Pics set ")
                PropName = GetColumnName(EnumColumns.Picx)
                ' Serial is written into the SQL as integer text, and only the new value is passed
                ' as a parameter.
                SQLCmd.Append("[").Append(PropName).Append("]=@").Append(PropName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Sqlcon As SqlConnection = Nothing
                Dim DBTransEnable As Boolean = False
                If IsNothing(DBTrans) Then
                    Sqlcon = New SqlConnection(ConStr)
                Else
                    Sqlcon = DBTrans.Connection
                    DBTransEnable = True
                End If
                Using SqlCmdObj As New SqlCommand(SQLCmd.ToString, Sqlcon)
                    SQLCmd = Nothing
                    SqlCmdObj.Parameters.AddWithValue("@" & PropName, Value)
                    Try
                        If DBTransEnable Then
                            SqlCmdObj.Transaction = DBTrans
                        Else
                            Sqlcon.Open()
                        End If
                        SqlCmdObj.ExecuteNonQuery()
                        If Not DBTransEnable Then Sqlcon.Close()
                    Catch ex As Exception
                        ' With a transaction, a failed write throws an Exception carrying the error
                        ' for the caller to roll back. Without one, it is logged and rethrown, so
                        ' the cache below is not updated.
                        If DBTransEnable Then
                            ' The original exception stays available as InnerException for the
                            ' caller.
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Pics.Picx")
                            Throw
                        End If
                    Finally
                        If Not DBTransEnable Then Sqlcon.Dispose()
                    End Try
                End Using
            End If
            ' With a caller transaction the cache takes the new value as soon as the statement
            ' runs, before the caller commits or rolls back.
            If UpdateInternalObj Then
                ' The cache takes the value only when it holds this Serial; otherwise the next
                ' getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Picx = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read-through cache and write-through update as Picx, applied to the Category column.
    ''' </summary>
    Public Property Category(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Category
            Else
                ' On a cache miss, LoadItem replaces DataObj with this Serial's row as a side
                ' effect of reading one column.
                Return CheckLoaded(LoadItem(Serial), Serial).Category
            End If
        End Get
        Set(ByVal Value As Integer)
            Dim PropName As String
            If UpdateDB Then
                Dim SQLCmd As New StringBuilder("Update Pics set ")
                PropName = GetColumnName(EnumColumns.Category)
                ' The update touches only Category and leaves the other columns of the row as they
                ' are.
                SQLCmd.Append("[").Append(PropName).Append("]=@").Append(PropName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Sqlcon As SqlConnection = Nothing
                Dim DBTransEnable As Boolean = False
                If IsNothing(DBTrans) Then
                    Sqlcon = New SqlConnection(ConStr)
                Else
                    Sqlcon = DBTrans.Connection
                    DBTransEnable = True
                End If
                Using SqlCmdObj As New SqlCommand(SQLCmd.ToString, Sqlcon)
                    SQLCmd = Nothing
                    SqlCmdObj.Parameters.AddWithValue("@" & PropName, Value)
                    Try
                        If DBTransEnable Then
                            SqlCmdObj.Transaction = DBTrans
                        Else
                            Sqlcon.Open()
                        End If
                        SqlCmdObj.ExecuteNonQuery()
                        If Not DBTransEnable Then Sqlcon.Close()
                    Catch ex As Exception
                        If DBTransEnable Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Pics.Category")
                            Throw
                        End If
                    Finally
                        If Not DBTransEnable Then Sqlcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Category = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read-through cache and write-through update as Picx, applied to the Keycode column.
    ''' </summary>
    Public Property Keycode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Keycode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Keycode
            End If
        End Get
        Set(ByVal Value As Integer)
            Dim PropName As String
            If UpdateDB Then
                Dim SQLCmd As New StringBuilder("Update Pics set ")
                PropName = GetColumnName(EnumColumns.Keycode)
                ' Example: Keycode(12) = 900 runs "Update Pics set [Keycode]=@Keycode where
                ' Serial=12" with @Keycode holding 900.
                SQLCmd.Append("[").Append(PropName).Append("]=@").Append(PropName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Sqlcon As SqlConnection = Nothing
                Dim DBTransEnable As Boolean = False
                If IsNothing(DBTrans) Then
                    Sqlcon = New SqlConnection(ConStr)
                Else
                    Sqlcon = DBTrans.Connection
                    DBTransEnable = True
                End If
                Using SqlCmdObj As New SqlCommand(SQLCmd.ToString, Sqlcon)
                    SQLCmd = Nothing
                    SqlCmdObj.Parameters.AddWithValue("@" & PropName, Value)
                    Try
                        If DBTransEnable Then
                            SqlCmdObj.Transaction = DBTrans
                        Else
                            Sqlcon.Open()
                        End If
                        SqlCmdObj.ExecuteNonQuery()
                        If Not DBTransEnable Then Sqlcon.Close()
                    Catch ex As Exception
                        If DBTransEnable Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Pics.Keycode")
                            Throw
                        End If
                    Finally
                        If Not DBTransEnable Then Sqlcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                ' With UpdateDB True and UpdateInternalObj False, the database changes while a
                ' cached copy of this Serial keeps the old Keycode.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Keycode = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read-through cache and write-through update as Picx, applied to the Status column.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Status
            End If
        End Get
        Set(ByVal Value As Integer)
            Dim PropName As String
            If UpdateDB Then
                Dim SQLCmd As New StringBuilder("Update Pics set ")
                PropName = GetColumnName(EnumColumns.Status)
                ' Only the Status column is written, so calling several setters runs one statement
                ' per column, each on its own connection unless a transaction is passed.
                SQLCmd.Append("[").Append(PropName).Append("]=@").Append(PropName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Sqlcon As SqlConnection = Nothing
                Dim DBTransEnable As Boolean = False
                If IsNothing(DBTrans) Then
                    Sqlcon = New SqlConnection(ConStr)
                Else
                    Sqlcon = DBTrans.Connection
                    DBTransEnable = True
                End If
                Using SqlCmdObj As New SqlCommand(SQLCmd.ToString, Sqlcon)
                    SQLCmd = Nothing
                    SqlCmdObj.Parameters.AddWithValue("@" & PropName, Value)
                    Try
                        If DBTransEnable Then
                            SqlCmdObj.Transaction = DBTrans
                        Else
                            Sqlcon.Open()
                        End If
                        SqlCmdObj.ExecuteNonQuery()
                        If Not DBTransEnable Then Sqlcon.Close()
                    Catch ex As Exception
                        If DBTransEnable Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Pics.Status")
                            Throw
                        End If
                    Finally
                        If Not DBTransEnable Then Sqlcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = Value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same read-through cache and write-through update as Picx, applied to the Smallpic bytes.
    ''' </summary>
    Public Property Smallpic(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Byte()
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Smallpic
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Smallpic
            End If
        End Get
        Set(ByVal Value As Byte())
            Dim PropName As String
            If UpdateDB Then
                Dim SQLCmd As New StringBuilder("Update Pics set ")
                PropName = GetColumnName(EnumColumns.Smallpic)
                SQLCmd.Append("[").Append(PropName).Append("]=@").Append(PropName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Sqlcon As SqlConnection = Nothing
                Dim DBTransEnable As Boolean = False
                If IsNothing(DBTrans) Then
                    Sqlcon = New SqlConnection(ConStr)
                Else
                    Sqlcon = DBTrans.Connection
                    DBTransEnable = True
                End If
                Using SqlCmdObj As New SqlCommand(SQLCmd.ToString, Sqlcon)
                    SQLCmd = Nothing
                    ' The byte array is sent as a parameter, so its contents never enter the SQL
                    ' text.
                    SqlCmdObj.Parameters.AddWithValue("@" & PropName, Value)
                    Try
                        If DBTransEnable Then
                            SqlCmdObj.Transaction = DBTrans
                        Else
                            Sqlcon.Open()
                        End If
                        SqlCmdObj.ExecuteNonQuery()
                        If Not DBTransEnable Then Sqlcon.Close()
                    Catch ex As Exception
                        If DBTransEnable Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Pics.Smallpic")
                            Throw
                        End If
                    Finally
                        If Not DBTransEnable Then Sqlcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Smallpic = Value
            End If
        End Set
    End Property

#End Region 'end Properts
    ''' <summary>
    ''' Every SQL builder in the class takes its column names from here, so renaming a column in
    ''' Pics only needs the matching Case changed.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        'start switch case For Each column
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Picx
                Return "Picx"
            Case EnumColumns.Category
                Return "Category"
            Case EnumColumns.Keycode
                Return "Keycode"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Smallpic
                Return "Smallpic"
            Case EnumColumns.NoColumnName
                ' The empty name lets Getfilters skip the column for a NoColumnName filter.
                Return ""
            Case Else
                ' Only reached for values outside the declared members, for which Enum.ToString
                ' gives the number as text.
                Return Col.ToString
        End Select
        'end switch case For Each column
    End Function

    ''' <summary>
    ''' Returns an empty string when there are no sort columns and no random order, so callers can
    ''' append the result unconditionally. Example: Status descending then Serial, with
    ''' RandomResults, gives " order by [Status] desc,[Serial],newid()".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sQuery As New StringBuilder
        With sQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                ' Drops the comma left after the last column.
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If sQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    ' With random order alone the whole clause is written here, and GetDataTable
                    ' cuts its " order by " prefix when it places the clause inside over().
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sQuery.ToString
    End Function

    ''' <summary>
    ''' Builds the where-clause text that follows GetDataTable's Serial&lt;&gt;0 and appends its
    ''' parameters to PList. Each written filter has the shape "[and|or] [(] column op value [)]".
    ''' For Contains it is "op(column, value)" instead. Filters of Nothing give an empty string.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sQuery As New StringBuilder
        With sQuery
            If Not IsNothing(Filters) Then
                Dim RemoveCondition As Boolean = True
                Dim IsParameter As Boolean
                For Each Filter As Criteria In Filters
                    IsParameter = False
                    RemoveCondition = True
                    ' RemoveCondition True means the filter is written. It turns False only for a
                    ' RangeValues filter whose RangeInfo has Enable False, and that filter is then
                    ' skipped whole, joiner and brackets included.
                    If Filter.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Filter.KeyValue) Then
                            RemoveCondition = CType(Filter.KeyValue, RangeInfo).Enable
                        End If
                    End If
                    If RemoveCondition Then
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                                'no append
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operation text comes first and wraps the
                                ' column and value as a call.
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select
                        ' A NoColumnName filter writes no column, so its KeyValue or operation
                        ' must form the whole condition.
                        If Filter.ColName <> EnumColumns.NoColumnName Then .Append(GetColumnName(Filter.ColName))
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                           
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select
                        Select Case Filter.DataType
                            Case EnumDataType.Txt
                                Select Case Filter.Operation
                                    Case EnumOperation.Contains
                                        ' Text parameters are named after their column and
                                        ' numbered by their place in PList, so a column may appear
                                        ' in several Txt filters per query.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue.ToString))
                                End Select
                                ' The name appended here is the one just added, since PList.Count
                                ' - 1 is its index. Example: with two parameters already in PList,
                                ' a Keycode filter is written as @Keycode2.
                                .Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' The list goes straight into the SQL text rather than through a
                                ' parameter.
                                .Append(GetSerialsStrFromList(Filter.KeyValue))
                            Case EnumDataType.Int
                                ' Int values are also written as literal text. CInt throws if
                                ' KeyValue cannot be converted.
                                .Append(CInt(Filter.KeyValue))
                            Case EnumDataType.RangeValues
                                If RemoveCondition Then
                                    Dim Obj As RangeInfo = Filter.KeyValue
                                    ' Two parameters hold the bounds. Example: a Serial range with
                                    ' PList empty writes "@Serial0 And @Serial1" after the
                                    ' operation text.
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Obj.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Obj.ToValue))
                                    sQuery.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    Obj = Nothing
                                End If
                            ' No_DATA writes nothing after the column and operation, for
                            ' operations that need no value.
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Other data types pass KeyValue unchanged as a parameter, whose
                                ' SQL type is inferred from the value.
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                                .Append("@").Append(GetColumnName(Filter.ColName)).Append(PList.Count - 1)
                        End Select
                        Select Case Filter.Operation
                            Case EnumOperation.Contains
                                ' Closes the call opened for Contains before any bracket this
                                ' filter closes.
                                .Append(")")
                        End Select
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End If
        End With
        Return sQuery.ToString
    End Function

    ''' <summary>
    ''' Splits on spaces, dropping empty words, and joins the words with And or Or. Inside double
    ''' quotes the words are joined with near instead. Example: red "big car" with And_ gives red
    ''' And "big near car".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        '##### Start Search
        Dim nSearchQuery As New StringBuilder

        ' Splitting on single spaces with empty entries removed means runs of spaces count as one
        ' separator and an empty string gives an empty result.
        Dim words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim WordCount As Integer = 0
        Dim ReachedDoubleQuote As Boolean = False

        With nSearchQuery
            Do While WordCount < words.Length
                If WordCount = 0 Then
                Else
                    'Operator If not exact search

                    If ReachedDoubleQuote Then
                        ' No near is placed next to a word that is a lone double quote, so the
                        ' quote mark stays attached to the phrase without an operator around it.
                        If Not words(WordCount - 1) = """" And Not words(WordCount) = """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' For any other ContainsType, such as Empty_, nothing is inserted and
                        ' adjacent words run together.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' The quote count is the length lost by removing quotes. An odd count toggles
                ' phrase mode. Example: "a b" c with OR_ gives "a near b" Or c, because the first
                ' word opens the phrase, the second closes it, and c is joined with Or.
                If (words(WordCount).Length - words(WordCount).Replace("""", "").Length) Mod 2 = 1 Then
                    If ReachedDoubleQuote = True Then
                        ReachedDoubleQuote = False
                    Else
                        ReachedDoubleQuote = True
                    End If
                End If
                nSearchQuery.Append(words(WordCount))
                WordCount = WordCount + 1
            Loop
        End With

        '##### End Search
        Return nSearchQuery.ToString
    End Function
    ' Find all non-logical words and strip them out
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Matches each listed word, single letter or digit as a whole word, together with up to
        ' one whitespace character on each side. Matching ignores case.
        Dim NoisePattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim CleanKeys As String = System.Text.RegularExpressions.Regex.Replace(s, NoisePattern, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Each match became one space, so whitespace runs are collapsed and the ends trimmed.
        ' Example: "The red car is fast" gives "red car fast".
        CleanKeys = System.Text.RegularExpressions.Regex.Replace(CleanKeys, "\s+", " ")
        Return CleanKeys.Trim
    End Function

    ' To detect redundant calls
    Private disposedValue As Boolean = False ' To detect redundant calls
    ''' <summary>
    ''' Only the DataObj cache is released. A second call does nothing, as disposedValue is already
    ''' True.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub
#Region " IDisposable Support "
    ' Visual Basic adds code here to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        ' Dispose(True) has already run, so the finalizer is told not to run for this object.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
    ''' <summary>
    ''' Shared, so it can be read without an instance. The value is returned unchanged.
    ''' </summary>
    Public Shared ReadOnly Property MaxImageSize_KB() As Integer
        Get
            Return 256000
        End Get
    End Property

    ''' <summary>
    ''' Returns Serial, Keycode as itemcode, and on request smallpic and picx as largepic, for
    ''' ItemsPics rows whose Keycode appears as an itemcode in the itemmoves or docs rows of this
    ''' document. The IN tests return each Pics row at most once, however many moves mention its
    ''' item. Failure gives Nothing, and no matches give an empty table.
    ''' </summary>
    Public Function GetItemsPicsForSpecificDocumnet(DocSerial_ As Integer, ShowSmallPic_ As Boolean, ShowLargePic_ As Boolean) As DataTable
        Dim SQL As New StringBuilder("select serial,keycode as itemcode")
        With SQL
            If ShowSmallPic_ Then .Append(",smallpic")
            If ShowLargePic_ Then .Append(",picx as largepic")
            .Append(" from pics where category=@category and ((keycode in (select itemcode from itemmoves where itemmoves.document=@docserial)) or (keycode in (select itemcode from docs where docs.document=@docserial)))")
        End With

        Try
            ' This query takes its connection string from SharedFunctions.GetConStr rather than
            ' the instance's ConStr, and it runs outside any transaction. The adapter opens and
            ' closes that connection itself.
            Using DA As New SqlDataAdapter(SQL.ToString, SharedFunctions.GetConStr())

                With DA.SelectCommand.Parameters
                    .AddWithValue("@category", Pics_DAO.EnumPicCategory.ItemsPics)
                    .AddWithValue("@docserial", DocSerial_)
                End With
                Dim DT As New DataTable("D")
                DA.Fill(DT)
                Return DT
            End Using
        Catch ex As Exception
            LogError(ex, ":: @Pics_DAO.GetItemsPicsForSpecificDocumnet")
            Return Nothing
        End Try
    End Function

    Public Function GetThumbnail(LargePic_ As Image) As Image
        ' The Bitmap constructor scales the image to exactly 150 by 112 pixels, whatever its
        ' aspect ratio. The caller owns the new Bitmap and must dispose it, while the source image
        ' is left as it was.
        Return (New Bitmap(LargePic_, 150, 112))
    End Function

    Public Function GetByteArray_FromImage(ByVal Img_ As Image) As Byte()
        Using MS As New MemoryStream
            ' The image is encoded as JPEG whatever its source format, so the bytes returned are
            ' always JPEG data and the encoding is lossy.
            Img_.Save(MS, Imaging.ImageFormat.Jpeg)
            Return MS.ToArray
        End Using
    End Function
End Class
