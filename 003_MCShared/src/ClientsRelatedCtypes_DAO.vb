' Provides data access for the ClientsRelatedCtypes table, whose rows carry an identity Serial
' plus integer Scode, Client and Ctype_ values. LoadItem reads one row, SaveData writes one, the
' indexed properties change one field at a time and DeleteItem removes a row. Sets of rows go
' through GetDataTable, GetListDataObj, UpdateDataTable and the two DeleteSomeItems overloads. All
' SQL text takes its column names from GetColumnName, and GetDataTable builds its WHERE and ORDER
' BY parts through Getfilters and GetSortQuery. The writing methods either open their own
' connection or run on the connection of a passed transaction, and with a passed transaction most
' of them throw on failure rather than only logging. DataObj caches the last loaded row so the
' property getters can skip the database when asked for the same Serial.
Option Strict On
Imports System
Imports System.Data
Imports System.Text
Imports System.Data.Common
Imports System.Xml.Schema
Imports System.Text.RegularExpressions
Imports System.Data.SqlClient
Imports System.Collections.Generic

Public Class ClientsRelatedCtypes_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' The table's columns, named in SQL by GetColumnName. NoColumnName maps to an empty name, so
    ''' Getfilters writes no column for it and such a criterion carries only its operation and
    ''' value.
    ''' </summary>
    Public Enum EnumColumns
        Serial
        Scode
        Client
        Ctype_
        NoColumnName
    End Enum
    ''' <summary>
    ''' The numeric values matter: a variable of this type set to Nothing holds 0, which is Error_,
    ''' so DeleteItem reports Error_ unless it reaches its success line.
    ''' </summary>
    Public Enum EnumDeleteClientsRelatedCtype
        Error_ = 0
        Success = 1
    End Enum
    ''' <summary>
    ''' One condition for Getfilters. KeyValue must match DataType: text for Txt, an Integer for
    ''' Int, a List(Of Integer) for ListOfInteger and a RangeInfo for RangeValues. Any other type is
    ''' passed as a parameter as it is. ConditionType picks the joining word written before the
    ''' condition, Position adds an opening or closing bracket, and ContainsType is read only with
    ''' the Contains operation, to join the search words.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        Public KeyValue As Object = New Object()
        Public Operation As EnumOperation = Nothing 'Equal,Greater ,... > , < , != , >= , <=
        Public ConditionType As EnumCondition_And_Or = Nothing 'And , Or
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or 'And , Or
        Public Sub New()
        End Sub
        ''' <summary>
        ''' The optional arguments default to joining with and, no brackets and and-joined search
        ''' words. That suits most single filters, because GetDataTable always writes a condition of
        ''' its own before the filters.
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
    ''' One ORDER BY entry for GetSortQuery; IsDesc adds desc after the bracketed column name.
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
    ''' A plain row holder. Fields that are not selected or are NULL stay 0, so a 0 cannot be told
    ''' apart from a missing value.
    ''' </summary>
    Public Class ClientsRelatedCtypeInfo
        Public Serial As Integer
        Public Scode As Integer
        Public Client As Integer
        Public Ctype_ As Integer
    End Class
    ''' <summary>
    ''' The last row loaded with UpdateInternalObj set. The property getters use it only when its
    ''' Serial equals the one asked for, and the setters keep its field in step with what they
    ''' write.
    ''' </summary>
    Private DataObj As ClientsRelatedCtypeInfo = Nothing
    ''' <summary>
    ''' The connection string and database name go to SoftexDAO; MyBase.ConStr is what every method
    ''' here opens.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub
    'Select 
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As ClientsRelatedCtypeInfo
        ' LoadItem always runs on its own connection, never inside a transaction. When no row has
        ' the Serial, the returned object is all zeros, Serial included. On any error it logs and
        ' returns Nothing. Either result replaces DataObj when UpdateInternalObj is True, so a
        ' failed load also clears the cache.
        Dim DataObjTMP As New ClientsRelatedCtypeInfo
        Using cn As New SqlConnection(MyBase.ConStr)
            Using cmd As New SqlCommand("select * from [ClientsRelatedCtypes] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", cn)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    cn.Open()
                    Dim dr As SqlDataReader = cmd.ExecuteReader()
                    If dr.Read Then
                        ' Serial is taken from the argument, not the row; NULL columns keep their
                        ' default 0.
                        DataObjTMP.Serial = Serial
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Scode))) Then DataObjTMP.Scode = CType(dr(GetColumnName(EnumColumns.Scode)), Integer)
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Client))) Then DataObjTMP.Client = CType(dr(GetColumnName(EnumColumns.Client)), Integer)
                        If Not IsDBNull(dr(GetColumnName(EnumColumns.Ctype_))) Then DataObjTMP.Ctype_ = CType(dr(GetColumnName(EnumColumns.Ctype_)), Integer)
                    End If
                    dr.Close() : dr = Nothing
                    cn.Close()
                Catch ex As Exception
                    LogError(ex, " :: ClientsRelatedCtypes.LoadItem")
                    DataObjTMP = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then
            DataObj = DataObjTMP
        End If
        Return DataObjTMP
    End Function

    'Save
    Public Function SaveData(ByVal Serial As Integer, ByVal Scode As Integer, ByVal Client As Integer, ByVal Ctype_ As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        ' SaveData treats Serial 0 as an insert and any other value as an update of that row.
        ' Example: SaveData(0, 3, 17, 2) runs the insert, reads the new identity from @newcode and
        ' reports it through save.Finish. SaveData(42, 3, 17, 2) updates row 42 and reports 42,
        ' because the affected-row count is not read.
        Dim save As New SaveResult
        Dim Cn As SqlClient.SqlConnection = Nothing
        ' CnIsItParamter marks a borrowed connection. Such a connection is neither opened, closed
        ' nor disposed here, because the owner of the transaction holds it.
        Dim CnIsItParamter As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(MyBase.ConStr)
        Else
            Cn = DBTrans.Connection
            CnIsItParamter = True
        End If
        Dim strSQL As New StringBuilder
        If Serial = 0 Then
            ' @@identity is read in the same batch, so the new key comes back through the @newcode
            ' output parameter.
            strSQL.Append("Insert Into ClientsRelatedCtypes ([").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Client)).Append("],[").Append(GetColumnName(EnumColumns.Ctype_)).Append("]) Values (@Scode,@Client,@Ctype_) set @newcode=@@identity") 'Save New
        Else
            strSQL.Append("UPDATE ClientsRelatedCtypes SET [").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Client)).Append("]= @Client,[").Append(GetColumnName(EnumColumns.Ctype_)).Append("]= @Ctype_ where Serial=@Serial") 'Update
        End If
        Using cmd As New SqlCommand(strSQL.ToString, Cn)
            strSQL = Nothing
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.Ctype_), Ctype_)
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If CnIsItParamter Then cmd.Transaction = DBTrans
            Try
                If Not CnIsItParamter Then Cn.Open()
                cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' Only the insert text fills @newcode, so it is read only when Serial was 0.
                    Serial = CType(cmd.Parameters("@newcode").Value, Integer)
                End If
                If Not CnIsItParamter Then Cn.Close()
                save.Finish(Serial, Result.Success, "")
            Catch SqlEx As SqlClient.SqlException
                LogError(SqlEx, " ::ClientsRelatedCtypes.SaveData")
                ' 2601 is SQL Server's duplicate-key error for a unique index; it is reported as
                ' SavedBefore with key 0, and every other failure is Error_. Unlike the delete and
                ' update methods, SaveData does not throw inside a caller's transaction, so the
                ' caller must check the result before committing.
                If SqlEx.Number = 2601 Then
                    save.Finish(0, Result.SavedBefore, "")
                Else
                    save.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::ClientsRelatedCtypes.SaveData")
                save.Finish(0, Result.Error_, "")
            Finally
                If CnIsItParamter = False Then
                    Cn.Dispose()
                End If
            End Try
        End Using
        Return save
    End Function

    'Delete
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As sqlclient.sqlTransaction = Nothing) As EnumDeleteClientsRelatedCtype
        Dim result As EnumDeleteClientsRelatedCtype = Nothing
        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim CnIsItParamter As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New sqlclient.sqlconnection(MyBase.ConStr)
        Else
            Cn = DBTrans.Connection
            CnIsItParamter = True
        End If
        ' Deletes at most one row, by Serial. The count returned by ExecuteNonQuery is not
        ' checked, so a Serial with no row still gives Success.
        Using cmd As New sqlCommand("DELETE FROM ClientsRelatedCtypes WHERE Serial=@Serial", Cn)
            cmd.CommandType = CommandType.Text
            With cmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If CnIsItParamter Then
                    cmd.Transaction = DBTrans
                Else
                    Cn.Open()
                End If
                cmd.ExecuteNonQuery()
                If Not CnIsItParamter Then Cn.Close()
                result = EnumDeleteClientsRelatedCtype.Success
            Catch ex As Exception
                LogError(ex, " ::ClientsRelatedCtypes.DeleteItem")
                ' Inside a caller's transaction a failure becomes an exception, so the batch
                ' methods stop and roll back. On its own connection the method only returns
                ' Error_. The thrown exception carries no message, so the detail is found only in
                ' the log.
                If CnIsItParamter = True Then Throw New Exception
                result = EnumDeleteClientsRelatedCtype.Error_
            Finally
                If CnIsItParamter = False Then Cn.Dispose()
            End Try
        End Using
        Return result
    End Function
    ''' <summary>
    ''' Runs all the deletes in one transaction: either the caller's, or one begun here on a new
    ''' connection and committed only after every Serial has succeeded. An empty list commits an
    ''' empty transaction and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As sqlclient.sqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim Cn As sqlclient.sqlconnection = Nothing
        Dim CnIsItParamter As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New sqlclient.sqlconnection(MyBase.ConStr)
        Else
            Cn = DBTrans.Connection
            CnIsItParamter = True
        End If
        Try
            If CnIsItParamter = False Then
                Cn.Open()
                ' DBTrans is ByRef, so the caller's variable holds this transaction during the call.
                ' It is committed or rolled back here and then set back to Nothing.
                DBTrans = Cn.BeginTransaction()
            End If
            For Each q As Integer In Serials
                ' DBTrans is set on every pass, so DeleteItem throws rather than returning Error_.
                ' Either way control reaches the Catch below.
                If DeleteItem(q, DBTrans) <> EnumDeleteClientsRelatedCtype.Success Then
                    Throw New Exception
                End If
            Next
            If CnIsItParamter = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Cn.Close()
            End If
            result = True
        Catch ex As Exception
            LogError(ex, " ::ClientsRelatedCtypes.DeleteSomeItems")
            result = False
            ' With a caller's transaction the caller keeps ownership of it, and the new exception
            ' tells the caller to roll back. With its own transaction the method rolls back,
            ' clears DBTrans, disposes the connection and returns False.
            If CnIsItParamter Then
                Throw New Exception
            Else
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                Cn.Dispose()
            End If
        End Try
        Return result
    End Function
    ''' <summary>
    ''' First selects the Serial of every row matching Filters through GetDataTable, then deletes
    ''' those rows through the list overload in the same transaction. Outside a transaction a failed
    ''' query gives a DataSet with no tables, which the Count = 0 check catches; inside one
    ''' GetDataTable throws instead. No matching rows gives an empty list and a True result.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As sqlclient.sqlTransaction = Nothing) As Boolean
        Dim result As Boolean = False
        Dim gCols As New List(Of EnumColumns)
        gCols.Add(EnumColumns.Serial)
        Dim SerialsList As New List(Of Integer)
        Dim Ds As DataSet = GetDataTable(gCols, Filters, , , , , , DBTrans)
        If Ds.Tables.Count = 0 Then Return False
        For Each r As DataRow In Ds.Tables(0).Rows
            SerialsList.Add(CType(r(GetColumnName(EnumColumns.Serial)), Integer))
        Next
        If DeleteSomeItems(SerialsList, DBTrans) Then result = True
        Return result
    End Function


    'Get Datatable
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As sqlclient.sqlTransaction = Nothing) As DataSet
        ' Builds one SQL text from the requested columns, the filters, GroupBy and the sort, then
        ' fills a DataSet whose tables are renamed d0, d1 and so on. Without paging this is a
        ' plain select, with top ResultsCount when that is positive. With paging the select
        ' becomes a CTE named tbl with a Row_number column, followed by a second statement that
        ' counts the CTE rows, so d0 holds the page and d1 holds one RowsCount row.
        Dim strSQL As New StringBuilder
        Dim PList As New List(Of sqlclient.sqlParameter)
        'get RowsCount if needed
        Dim GetRowsCount As Boolean = False
        ' Paging is on only when RowNumber is given and its Enable flag is set.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then GetRowsCount = True
        With strSQL
            If GetRowsCount Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            'add columns
            For Each q As EnumColumns In Cols
                ' Each column is followed by a comma. When paging, that comma separates the last
                ' column from Row_number; otherwise it is removed further down.
                .Append(GetColumnName(q)).Append(",")
            Next
            If GetRowsCount Then
                .Append("Row_number() over ( order by ")
                Dim IsAdd As Boolean = True

                'add sort columns
                If SortColumns IsNot Nothing Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ". That prefix is cut
                        ' off because the over clause has already written order by.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        IsAdd = False
                    End If
                Else
                    IsAdd = False
                End If
                'endof add sort columns

                If Not IsAdd Then
                    '''''''add sort column
                    Dim ColumnsList As String() = System.Enum.GetNames(GetType(EnumColumns))
                    ' Row_number needs an ordering. Without sort columns it orders by serial,
                    ' unless GroupBy is given without Serial, since serial is then not a grouped
                    ' column; in that case it orders by the first requested column, so Cols must
                    ' not be empty. The loop over the enum names always finds Serial, so only the
                    ' GroupBy test decides.
                    For n As Integer = 0 To ColumnsList.Length - 1
                        If ColumnsList(n).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            IsAdd = True
                            Exit For
                        End If
                    Next
                    If Not IsAdd Then
                        .Append(GetColumnName(Cols(0)))
                    End If

                End If

                .Append(") as 'RowNumber'")
            Else
                ' When not paging, the trailing comma after the last column is dropped here.
                .Remove(.Length - 1, 1)
            End If

            ' Serial<>0 makes the WHERE clause always present, so each filter from Getfilters
            ' needs its own and/or word in front. For example, one Criteria on Client with And_
            ' gives "where Serial<>0  and Client" followed by the operation text and the value.
            .Append(" From [ClientsRelatedCtypes] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            'get filters
            .Append(Getfilters(Filters, PList))
            'end of get filters

            If GroupBy IsNot Nothing Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    'add columns
                    For Each q As EnumColumns In GroupBy
                        ' Each grouped column is followed by a comma, and the last comma is
                        ' removed just after the loop.
                        .Append(GetColumnName(q)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not GetRowsCount Then
                ''''get sort
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ''''''''
                .Append(")")
                ' Example: paging from 11 to 20 with ResultsCount 0 gives "with tbl as (select ...
                ' ) select  * from tbl where RowNumber between 11 and 20 order by RowNumber; with
                ' tbl as (select ... ) select count(*) as RowsCount from tbl".
                .Append("select ")
                ' token1 copies the whole text so far, from the CTE through the trailing "select
                ' ", so the count statement can repeat the CTE. A CTE serves only the statement
                ' right after it.
                Dim token1 As String = .ToString
                ' top cuts the page after the between filter, while count(*) in the second
                ' statement counts every filtered row and ignores both.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' FromValue and ToValue pass through CInt and are written into the text as
                    ' numbers; Row_number starts at 1.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                .Append(";").Append(token1).Append(" count(*) as RowsCount from tbl")
                token1 = Nothing
            End If

        End With

        Dim ds As New DataSet("D")
        Dim Cn As sqlclient.sqlconnection = Nothing
        ' Without a transaction, Fill opens and closes the new connection itself. With a
        ' transaction it uses the transaction's connection, which is already open.
        If IsNothing(DBTrans) Then
            Cn = New sqlclient.sqlconnection(MyBase.ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Using cmd As New sqlclient.sqlcommand(strSQL.ToString, Cn)
            strSQL = Nothing
            If PList.Count > 0 Then
                ' The parameters built by Getfilters move into the command. Their names do not
                ' clash, because each one carries the PList count at the moment it was made.
                For Each aParamter As sqlclient.SqlParameter In PList
                    cmd.Parameters.Add(aParamter)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New sqlclient.sqlDataAdapter(cmd)
                Try
                    ' Fill makes one table per result set: one without paging and two with it.
                    da.Fill(ds)
                    For p As Integer = 0 To ds.Tables.Count - 1
                        ds.Tables(p).TableName = "d" & CStr(p)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::ClientsRelatedCtypes.GetDataTable")
                    ' Outside a transaction an error is only logged and the DataSet comes back
                    ' with no tables. Inside a transaction it is rethrown with the full exception
                    ' text so the caller can roll back.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return ds
    End Function

    'Update DataTable
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As Boolean
        ' Writes a DataTable's changes back in one transaction. Added rows are inserted, Modified
        ' rows are updated by PrimaryColumn, Deleted rows go through DeleteItem and other rows are
        ' skipped. Example with Columns {Scode, Client} and PrimaryColumn Serial: "Insert Into
        ' ClientsRelatedCtypes ([Scode],[Client]) values (@Scode,@Client); set
        ' @newcode=@@identity" and "Update ClientsRelatedCtypes set Scode=@Scode,Client=@Client
        ' where Serial=@Serial".
        Dim strSQLInsert As New StringBuilder("Insert Into ClientsRelatedCtypes (")
        Dim strSQLUpdate As New StringBuilder("Update ClientsRelatedCtypes set ")
        Dim strSQLValues As New StringBuilder
        For Each q As EnumColumns In Columns
            strSQLInsert.Append("[").Append(GetColumnName(q)).Append("]").Append(",")
            ' The values list adds its comma before each entry except the first. The other two
            ' builders add one after each entry and trim the last one after the loop.
            If strSQLValues.Length <> 0 Then
                strSQLValues.Append(",")
            End If
            strSQLValues.Append("@").Append(GetColumnName(q))
            strSQLUpdate.Append(GetColumnName(q)).Append("=@").Append(GetColumnName(q)).Append(",")
        Next
        strSQLInsert.Remove(strSQLInsert.Length - 1, 1)
        strSQLInsert.Append(") values (").Append(strSQLValues.ToString).Append("); set @newcode=@@identity")
        strSQLValues = Nothing
        strSQLUpdate.Remove(strSQLUpdate.Length - 1, 1)
        strSQLUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim result As Boolean = Nothing
        Dim Cn As SqlClient.SqlConnection = Nothing
        Dim CnIsItParamter As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlClient.SqlConnection(MyBase.ConStr)
        Else
            Cn = DBTrans.Connection
            CnIsItParamter = True
        End If
        ' One command serves every row: its text and parameters are replaced for each row, and
        ' Transaction is set once because all rows share DBTrans.
        Using cmd As New sqlclient.sqlcommand("", Cn)
            Try
                If CnIsItParamter = False Then
                    Cn.Open()
                    ' DBTrans is ByRef, so the caller's variable holds the transaction opened here
                    ' until it is committed or rolled back and set back to Nothing.
                    DBTrans = Cn.BeginTransaction()
                End If
                cmd.Transaction = DBTrans
                For Each i As DataRow In Tablex.Rows
                    Select Case i.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If i.RowState = DataRowState.Added Then
                                cmd.CommandText = strSQLInsert.ToString
                            Else
                                cmd.CommandText = strSQLUpdate.ToString
                            End If
                            With cmd.Parameters
                                .Clear()
                                For Each q As EnumColumns In Columns
                                    ' Each listed column must exist in the table. Its value,
                                    ' DBNull included, is passed to the parameter as it is.
                                    .AddWithValue("@" & GetColumnName(q), i(GetColumnName(q)))
                                Next
                                If i.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' Only the update text has a WHERE on PrimaryColumn, so only
                                    ' Modified rows get that parameter.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), i(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            cmd.ExecuteNonQuery()
                            If i.RowState = DataRowState.Added Then
                                ' The new identity is written back into the row's Serial column,
                                ' so the table needs a Serial column even when Columns does not
                                ' list it.
                                i(GetColumnName(EnumColumns.Serial)) = cmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so its Serial comes from
                            ' the Original version. DBTrans is always set here, so DeleteItem
                            ' throws on failure and the whole batch rolls back.
                            DeleteItem(CType(i(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), Integer), DBTrans)
                    End Select
                Next
                If CnIsItParamter = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Cn.Close()
                End If
                result = True
            Catch ex As Exception
                LogError(ex, " ::ClientsRelatedCtypes.UpdateDataTable")
                result = False
                ' This follows the same ownership rule as DeleteSomeItems: a caller's transaction
                ' is left for the caller to roll back, and the method's own transaction is rolled
                ' back and its connection disposed here.
                If CnIsItParamter = True Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Cn.Dispose()
                End If
            End Try
        End Using
        Return result
    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction or random order and turns each row of its first
    ''' table into a ClientsRelatedCtypeInfo. Only the fields named in Cols are filled; the others
    ''' stay 0, as do NULL values. With paging, the RowNumber column and the count table are
    ''' ignored. Any error, including a failed query whose DataSet has no tables, returns Nothing
    ''' rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of ClientsRelatedCtypeInfo)
        Dim Result As New List(Of ClientsRelatedCtypeInfo)
        Try
            For Each r As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim obj As New ClientsRelatedCtypeInfo
                For Each col As EnumColumns In Cols
                    Select Case col
                        Case EnumColumns.Serial
                            If Not IsDBNull(r(GetColumnName(col))) Then obj.Serial = CType(r(GetColumnName(col)), Integer)
                        Case EnumColumns.Scode
                            If Not IsDBNull(r(GetColumnName(col))) Then obj.Scode = CType(r(GetColumnName(col)), Integer)
                        Case EnumColumns.Client
                            If Not IsDBNull(r(GetColumnName(col))) Then obj.Client = CType(r(GetColumnName(col)), Integer)
                        Case EnumColumns.Ctype_
                            If Not IsDBNull(r(GetColumnName(col))) Then obj.Ctype_ = CType(r(GetColumnName(col)), Integer)

                    End Select
                Next
                Result.Add(obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: ClientsRelatedCtypes.GetListDataObj")
            Result = Nothing
        End Try
        Return Result
    End Function


    ''' <summary>
    ''' Builds an info object from the given values only. It reads nothing from the database and
    ''' leaves DataObj alone.
    ''' </summary>
    Public Function GetObject(ByVal Serial As Integer, ByVal Scode As Integer, ByVal Client As Integer, ByVal Ctype_ As Integer) As ClientsRelatedCtypeInfo
        Dim Result As New ClientsRelatedCtypeInfo
        With Result
            .Serial = Serial
            .Scode = Scode
            .Client = Client
            .Ctype_ = Ctype_
        End With
        Return Result
    End Function
    ''' <summary>
    ''' The default property, so Me(serial) reads or writes that row's Scode. A getter miss calls
    ''' LoadItem with UpdateInternalObj True, so the loaded row becomes the new DataObj. With
    ''' UpdateDB False the setter changes only the cache; otherwise it updates the row on its own
    ''' connection or on the one from DBTrans.
    ''' </summary>
    Default Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' The getter returns the cached value only when DataObj holds the passed Serial.
            ' Otherwise it reads the database.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim strSQL As New StringBuilder("Update ClientsRelatedCtypes set ")
                Dim FName As String = GetColumnName(EnumColumns.Scode)
                ' Example: Serial 42 gives "Update ClientsRelatedCtypes set [Scode]=@Scode where
                ' Serial=42". The Serial is written into the text as a number, and the new value
                ' goes in as a parameter.
                strSQL.Append("[").Append(FName).Append("]=@").Append(FName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim CnIsItParamter As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(MyBase.ConStr)
                Else
                    Cn = DBTrans.Connection
                    CnIsItParamter = True
                End If
                Using cmd As New SqlClient.SqlCommand(strSQL.ToString, Cn)
                    strSQL = Nothing
                    cmd.Parameters.AddWithValue("@" & FName, Value)
                    Try
                        If CnIsItParamter Then
                            cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If CnIsItParamter = False Then Cn.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is rethrown with the original
                        ' exception inside. Without one it is logged and rethrown, so DataObj is not
                        ' updated below.
                        If CnIsItParamter = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ClientsRelatedCtypes.Scode")
                        Throw
                    Finally
                        If CnIsItParamter = False Then Cn.Dispose()
                    End Try
                End Using
            End If
            ' This only overwrites the one field, and only when DataObj already holds Serial.
            ' Otherwise DataObj is left alone and the next getter reads the database.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works as Scode does, for the Client column. In the setter both error paths wrap the
    ''' exception in a new one with the same message, and the log entry is written only when there
    ''' is no caller's transaction.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Client
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Client
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim strSQL As New StringBuilder("Update ClientsRelatedCtypes set ")
                Dim FName As String = GetColumnName(EnumColumns.Client)
                strSQL.Append("[").Append(FName).Append("]=@").Append(FName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim CnIsItParamter As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(MyBase.ConStr)
                Else
                    Cn = DBTrans.Connection
                    CnIsItParamter = True
                End If
                Using cmd As New SqlClient.SqlCommand(strSQL.ToString, Cn)
                    strSQL = Nothing
                    cmd.Parameters.AddWithValue("@" & FName, Value)
                    Try
                        If CnIsItParamter Then
                            cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If CnIsItParamter = False Then Cn.Close()
                    Catch ex As Exception
                        If CnIsItParamter = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ClientsRelatedCtypes.Client")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If CnIsItParamter = False Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Client = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' Works as Client does, for the Ctype_ column, with the same caching, connection and error
    ''' rules.
    ''' </summary>
    Public Property Ctype_(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Ctype_
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Ctype_
            End If
        End Get
        Set(ByVal Value As Integer)
            If UpdateDB = True Then
                Dim strSQL As New StringBuilder("Update ClientsRelatedCtypes set ")
                Dim FName As String = GetColumnName(EnumColumns.Ctype_)
                strSQL.Append("[").Append(FName).Append("]=@").Append(FName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Dim Cn As SqlClient.SqlConnection = Nothing
                Dim CnIsItParamter As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlClient.SqlConnection(MyBase.ConStr)
                Else
                    Cn = DBTrans.Connection
                    CnIsItParamter = True
                End If
                Using cmd As New SqlClient.SqlCommand(strSQL.ToString, Cn)
                    strSQL = Nothing
                    cmd.Parameters.AddWithValue("@" & FName, Value)
                    Try
                        If CnIsItParamter Then
                            cmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If CnIsItParamter = False Then Cn.Close()
                    Catch ex As Exception
                        If CnIsItParamter = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::ClientsRelatedCtypes.Ctype_")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If CnIsItParamter = False Then Cn.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Ctype_ = Value
            End If
        End Set
    End Property
    ''' <summary>
    ''' The names returned equal the enum names, so the Case Else fallback of Col.ToString gives the
    ''' same text. NoColumnName gives an empty string, which Getfilters relies on.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial : Return "Serial"
            Case EnumColumns.Scode : Return "Scode"
            Case EnumColumns.Client : Return "Client"
            Case EnumColumns.Ctype_ : Return "Ctype_"

            Case EnumColumns.NoColumnName : Return "" 'عمود وهمي للعدادات
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Example: Client descending then Serial gives " order by [Client] desc,[Serial]". With
    ''' RandomResults the text ends with ",newid()", and with no sort columns it is " order by
    ''' newid() " alone. No columns and no random order give an empty string, leaving the row order
    ''' to the server.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim strSort As New StringBuilder
        With strSort
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each q As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(q.Column)).Append("]").Append(IIf(q.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                If strSort.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return strSort.ToString
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of sqlclient.sqlParameter)) As String
        Dim strSQL As New StringBuilder
        If Not IsNothing(Filters) Then
            With strSQL
                Dim MustWrite As Boolean = True
                For Each q As Criteria In Filters
                    MustWrite = True
                    If q.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(q.KeyValue) Then
                        MustWrite = CType(q.KeyValue, RangeInfo).Enable
                    End If
                    If MustWrite Then
                        Select Case q.ConditionType  'And , Or
                            Case EnumCondition_And_Or.And_ : .Append(" and ")
                            Case EnumCondition_And_Or.OR_ : .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select

                        Select Case q.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case q.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operation text is written before an opening
                                ' bracket, and the column and value follow as its two arguments,
                                ' separated by a comma.
                                .Append(GetOperation(q.Operation)).Append("(")
                        End Select
                        Select Case q.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(q.ColName))
                        End Select
                        Select Case q.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(q.Operation))
                        End Select
                        Select Case q.DataType
                            Case EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(q.ColName) & PList.Count
                                Select Case q.Operation
                                    Case EnumOperation.Contains
                                        ' The Contains search text is first rewritten by
                                        ' GetSearchQuery, so its words are joined by And, Or or
                                        ' near.
                                        PList.Add(New sqlclient.sqlparameter(PName, GetSearchQuery(q.KeyValue.ToString, q.ContainsType)))

                                    Case Else
                                        PList.Add(New sqlclient.sqlparameter(PName, q.KeyValue.ToString))
                                End Select

                                .Append(PName)
                            Case EnumDataType.ListOfInteger
                                ' The text from GetSerialsStrFromList goes straight into the SQL;
                                ' no parameter is made for it.
                                .Append(GetSerialsStrFromList(CType(q.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' Integer values are written into the SQL text rather than
                                ' passed as parameters.
                                .Append(CType(q.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If MustWrite Then
                                    With CType(q.KeyValue, RangeInfo)
                                        ' Both names are written before the two Add calls. The
                                        ' text uses Count and Count+1, and each Add reads Count
                                        ' again after the previous Add, so the names match.
                                        strSQL.Append("@" & GetColumnName(q.ColName) & PList.Count).Append(" And @").Append(GetColumnName(q.ColName) & (PList.Count + 1))
                                        PList.Add(New sqlclient.sqlparameter("@" & GetColumnName(q.ColName) & PList.Count, .FromValue))
                                        PList.Add(New sqlclient.sqlparameter("@" & GetColumnName(q.ColName) & PList.Count, .ToValue))
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                .Append("@" & GetColumnName(q.ColName) & PList.Count)
                                PList.Add(New sqlclient.sqlparameter("@" & GetColumnName(q.ColName) & PList.Count, q.KeyValue))
                        End Select
                        Select Case q.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case q.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select

                    End If
                Next
            End With
        End If
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Example: "red car" gives "red And car", or "red Or car" with OR_. A quoted phrase splits
    ''' into a token starting with a quote and one ending with one; the first switches near mode on,
    ''' so the second is joined with near, giving a result like "red near car" inside its quotes. A
    ''' token that is only a quote mark gets no near beside it. Extra spaces vanish as empty tokens,
    ''' and an empty string gives an empty result.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim strSQL As New StringBuilder
        Dim Tokens As String() = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim Index As Integer = 0
        Dim MustWriteNear As Boolean = False
        With strSQL
            Do Until Index >= Tokens.Length
                If Index = 0 Then

                Else
                    If MustWriteNear Then
                        If Tokens(Index - 1) <> """" And Tokens(Index) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_ : .Append(" And ")
                            Case EnumCondition_And_Or.OR_ : .Append(" Or ")
                        End Select
                    End If
                End If
                ' A token with an odd number of quotes toggles near mode, so quotes must come in
                ' pairs or the rest of the text is joined with near.
                If (Tokens(Index).Length - Tokens(Index).Replace("""", "").Length) Mod 2 = 1 Then
                    If MustWriteNear Then
                        MustWriteNear = False
                    Else
                        MustWriteNear = True
                    End If
                End If
                strSQL.Append(Tokens(Index))
                Index += 1
            Loop
        End With
        Return strSQL.ToString
    End Function

    ''' <summary>
    ''' Removes the listed English words, single digits and single letters when they stand as whole
    ''' words, ignoring case and taking at most one space on each side. It then collapses runs of
    ''' white space and trims. Example: "Find the CAR" loses " the " and becomes "Find CAR"; "Find"
    ''' survives because a listed word must end at a word boundary.
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Dim s2 As String = "\s?\b(?:" & _
               "about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|" & _
               "because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|" & _
               "each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|" & _
               "into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|" & _
               "now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|" & _
               "still|such|take|than|that|the|their|them|then|there|these|they|this|those|" & _
               "through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|" & _
               "which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|" & _
               "t|u|v|w|x|y|z" & _
               ")\b\s?"

        Dim s3 As String = Regex.Replace(s, s2, " ", RegexOptions.IgnoreCase)
        s3 = Regex.Replace(s3, "\s+", " ")
        Return s3.Trim
    End Function
    'End of InternalFunctions
#Region " IDisposable Support "
    ''' <summary>
    ''' Makes repeated Dispose calls do nothing. No connection is held between calls, so disposing
    ''' only drops DataObj.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Follows the usual dispose pattern: it runs the disposing path once, then tells the garbage
    ''' collector to skip finalization.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
