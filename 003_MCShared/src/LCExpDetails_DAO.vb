Option Strict Off
Option Explicit On

Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions



''' <summary>
''' Data access for rows of the LCExpDetails table, which inherits its connection settings and error
''' logging from SoftexDAO. It offers single-row load, save and delete; batch deletes; a dynamic
''' query builder driven by column, filter and sort lists; DataTable write-back; and one property
''' per column that reads or writes one cell by Serial. Methods that take an optional SqlTransaction
''' join the caller's transaction and connection. Without one, they open and dispose their own
''' connection.
''' </summary>
Public Class LCExpDetails_DAO
    Inherits SoftexDAO
    Implements IDisposable


    ''' <summary>
    ''' Holds one cached record, the last one LoadItem stored. The per-column property getters
    ''' answer from it when its Serial matches the requested one, and the setters patch it after a
    ''' write, so it can go stale if the table is changed by other code.
    ''' </summary>
    Dim DataObj As LCExpDetailInfo = Nothing

    ''' <summary>
    ''' The connection string and database name go to the SoftexDAO base constructor. The
    ''' ConStr/constr used by every method here is read from that base.
    ''' </summary>
    Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Result of DeleteItem. Error_ is 0, so a variable declared as this enum and left at Nothing
    ''' already reads as Error_ until success is set.
    ''' </summary>
    Public Enum EnumDeleteLCExpDetail
        Error_ = 0
        Success = 1

    End Enum

    ''' <summary>
    ''' A plain in-memory copy of one LCExpDetails row, with one public field per EnumColumns member
    ''' except NoColumnName. A field left unread or read as NULL keeps its .NET default (0 or
    ''' DateTime.MinValue).
    ''' </summary>
    Public Class LCExpDetailInfo

        Sub New()
        End Sub

        Public Serial As Int32
        Public Lc As Int32
        Public Imetype As Int32
        Public Imexpcategory As Int32
        Public Amount As Decimal

        Public Estamount As Decimal
        ''' <summary>
        ''' SaveData takes no value for this field, so it is only filled when a row is read back or
        ''' through the Servernow property.
        ''' </summary>
        Public Servernow As DateTime
        Public Scode As Int32
        Public Precentage As Decimal
        Public Qty As Decimal
        Public Itemcode As Int32
        Public Packsize As Decimal
        Public Packcode As Int32
    End Class
    ''' <summary>
    ''' Reads the whole row with the given Serial into a new LCExpDetailInfo and, by default, also
    ''' stores it as the cached DataObj that the property getters consult. When no row matches, the
    ''' returned object keeps Serial 0 and all defaults rather than being Nothing. Nothing is
    ''' returned only when the query throws.
    ''' </summary>
    Public Function LoadItem(Serial As Int32, Optional ByVal UpdateInternalObj As Boolean = True) As LCExpDetailInfo
        Dim RetObj As New LCExpDetailInfo
        Using MainCon As New SqlConnection(ConStr)

            ' Serial is passed as a parameter here. The property setters further down append it to
            ' the SQL text as a number instead.
            Using com As New SqlCommand("select * from [LCExpDetails] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", MainCon)
                com.Parameters.AddWithValue("@Serial", Serial)
                Try
                    MainCon.Open()
                    Dim RD As SqlDataReader = com.ExecuteReader()
                    ' Only the first row is read. Serial is copied from the argument, not from the
                    ' reader, so a found row is marked by a non-zero Serial in the result.
                    If RD.Read Then
                        RetObj.Serial = Serial
                        ' Every column is checked for DBNull before assignment, because assigning
                        ' DBNull to an Int32 or Decimal field would throw. A NULL column therefore
                        ' leaves the field at 0.
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Lc))) Then
                            RetObj.Lc = RD.Item(GetColumnName(EnumColumns.Lc))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Imetype))) Then
                            RetObj.Imetype = RD.Item(GetColumnName(EnumColumns.Imetype))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Imexpcategory))) Then
                            RetObj.Imexpcategory = RD.Item(GetColumnName(EnumColumns.Imexpcategory))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Amount))) Then
                            RetObj.Amount = RD.Item(GetColumnName(EnumColumns.Amount))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Estamount))) Then
                            RetObj.Estamount = RD.Item(GetColumnName(EnumColumns.Estamount))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Servernow))) Then
                            RetObj.Servernow = RD.Item(GetColumnName(EnumColumns.Servernow))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Scode))) Then
                            RetObj.Scode = RD.Item(GetColumnName(EnumColumns.Scode))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Precentage))) Then
                            RetObj.Precentage = RD.Item(GetColumnName(EnumColumns.Precentage))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Qty))) Then
                            RetObj.Qty = RD.Item(GetColumnName(EnumColumns.Qty))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Itemcode))) Then
                            RetObj.Itemcode = RD.Item(GetColumnName(EnumColumns.Itemcode))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Packsize))) Then
                            RetObj.Packsize = RD.Item(GetColumnName(EnumColumns.Packsize))
                        End If
                        If Not IsDBNull(RD.Item(GetColumnName(EnumColumns.Packcode))) Then
                            RetObj.Packcode = RD.Item(GetColumnName(EnumColumns.Packcode))
                        End If

                    End If

                    RD.Close()
                    RD = Nothing
                    MainCon.Close()
                Catch ex As Exception
                    LogError(ex, " :: LCExpDetails.LoadItem")
                    ' On failure the result becomes Nothing. If UpdateInternalObj is set, the
                    ' cache below is then also cleared, so the next property get reloads from the
                    ' database.
                    RetObj = Nothing
                End Try
            End Using

        End Using


        ' The cache is replaced even when no row was found, leaving a Serial 0 object as DataObj.
        If UpdateInternalObj Then
            DataObj = RetObj
        End If

        Return RetObj

    End Function

    ''' <summary>
    ''' Inserts or updates a row through the AddLCExpDetail stored procedure. Each parameter name is
    ''' "@" plus the column name from GetColumnName, so the procedure's parameters must keep those
    ''' names. Pass Serial 0 to have the new key returned in the SaveResult; otherwise the given
    ''' Serial is returned.
    ''' </summary>
    Public Function SaveData(Serial As Int32,
 _
                            Lc As Int32,
 _
                            Imetype As Int32,
 _
                            Imexpcategory As Int32,
 _
                            Amount As Decimal,
 _
                            Estamount As Decimal,
 _
                            Scode As Int32,
 _
                            Precentage As Decimal,
 _
                            Qty As Decimal,
 _
                            Itemcode As Int32,
 _
                            Packsize As Decimal,
 _
                            Packcode As Int32,
 _
                            Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult

        Dim RetRes As New SaveResult
        Dim Con As SqlConnection = Nothing
        Dim ExternalCon As Boolean = False
        ' With no transaction, a private connection is created and disposed in the Finally below.
        ' With one, its connection is borrowed and left open for the caller.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(constr)
        Else
            Con = DBTrans.Connection
            ExternalCon = True
        End If

        Using com As New SqlCommand("AddLCExpDetail", Con)

            com.CommandType = CommandType.StoredProcedure

            With com.Parameters

                .AddWithValue("@" & GetColumnName(EnumColumns.Serial),
                              Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Lc),
                              Lc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Imetype),
                              Imetype)
                .AddWithValue("@" & GetColumnName(EnumColumns.Imexpcategory),
                              Imexpcategory)
                .AddWithValue("@" & GetColumnName(EnumColumns.Amount),
                              Amount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Estamount),
                              Estamount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode),
                              Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Precentage),
                              Precentage)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qty),
                              Qty)
                .AddWithValue("@" & GetColumnName(EnumColumns.Itemcode),
                              Itemcode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packsize),
                              Packsize)
                .AddWithValue("@" & GetColumnName(EnumColumns.Packcode),
                              Packcode)
                ' The procedure writes the new row's key here. It is read back only when Serial
                ' was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output


            End With



            ' A command on a connection that has an open transaction must be enlisted in it, or
            ' SQL Server refuses to execute it.
            If ExternalCon Then

                com.Transaction = DBTrans
            End If

            Try
                If ExternalCon = False Then Con.Open()
                com.ExecuteNonQuery()

                ' For Serial 0 the output value becomes the saved key. For example, saving with
                ' Serial 0 and the procedure setting @newcode to 57 makes the SaveResult carry 57.
                If Serial = 0 Then Serial = com.Parameters.Item("@newcode").Value
                If ExternalCon = False Then Con.Close()
                RetRes.Finish(Serial, Result.Success, "")

            Catch ex As SqlException
                LogError(ex, " ::LCExpDetails.SaveData")

                ' SQL Server error 2601 is a duplicate key in a unique index, reported as
                ' SavedBefore instead of a general error. In both cases the returned key is 0.
                If ex.Number = 2601 Then
                    RetRes.Finish(0, Result.SavedBefore, "")
                Else
                    RetRes.Finish(0, Result.Error_, "")
                End If

            Catch ex As Exception
                LogError(ex, " ::LCExpDetails.SaveData")
                RetRes.Finish(0, Result.Error_, "")

            Finally
                ' Only a private connection is disposed. A borrowed one belongs to the caller's
                ' transaction.
                If ExternalCon = False Then Con.Dispose()
            End Try

        End Using

        Return RetRes
    End Function

    ''' <summary>
    ''' Deletes the row with the given Serial, returning Success even when no row matched, since the
    ''' affected-row count is not checked. Inside a caller's transaction, a failure is rethrown so
    ''' the caller can roll back. With a private connection, it is logged and returned as Error_.
    ''' </summary>
    Public Function DeleteItem(Serial As Int32, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteLCExpDetail
        Dim RetRes As EnumDeleteLCExpDetail = Nothing
        Dim Con As SqlConnection = Nothing
        Dim ExternalCon As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(constr)
        Else
            Con = DBTrans.Connection
            ExternalCon = True
        End If
        Using com As New SqlCommand("DELETE FROM LCExpDetails WHERE Serial=@Serial", Con)

            com.CommandType = CommandType.Text

            With com.Parameters
                .AddWithValue("@Serial", Serial)
            End With

            Try
                If ExternalCon Then
                    com.Transaction = DBTrans
                Else
                    Con.Open()

                End If


                com.ExecuteNonQuery()

                If ExternalCon = False Then Con.Close()
                RetRes = EnumDeleteLCExpDetail.Success
            Catch ex As Exception
                LogError(ex, " ::LCExpDetails.DeleteItem")
                If ExternalCon Then
                    ' The new exception carries no message or inner exception. The detail is only
                    ' in the log written just above.
                    Throw New Exception
                Else
                    RetRes = EnumDeleteLCExpDetail.Error_
                End If
            Finally
                If ExternalCon = False Then Con.Dispose()
            End Try

        End Using

        Return RetRes
    End Function

    ''' <summary>
    ''' Deletes every listed Serial as one unit. Without a caller's transaction, it opens a
    ''' connection, starts its own transaction, commits if all deletes succeed and rolls back
    ''' otherwise. An empty list commits nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(Serials As List(Of Int32), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetRes As Boolean = False
        Dim Con As SqlConnection = Nothing
        Dim ISExternalCon As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(constr)
        Else
            Con = DBTrans.Connection
            ISExternalCon = True
        End If
        Try
            If ISExternalCon = False Then
                Con.Open()
                ' Because DBTrans is ByRef, the transaction started here is written into the
                ' caller's variable until it is cleared after commit or rollback.
                DBTrans = Con.BeginTransaction
            End If


            For Each ser As Int32 In Serials


                ' Passing the transaction makes DeleteItem treat it as external, so a failing
                ' delete throws instead of returning Error_. Both paths land in the Catch below.
                If DeleteItem(ser, DBTrans) <> EnumDeleteLCExpDetail.Success Then
                    Throw New Exception
                End If


            Next

            If ISExternalCon = False Then
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If


            RetRes = True
        Catch ex As Exception
            LogError(ex, " ::LCExpDetails.DeleteSomeItems")
            RetRes = False
            ' Inside a caller's transaction, the error is thrown on and the rollback is left to
            ' the caller. With its own transaction, the rollback happens here and False is
            ' returned.
            If ISExternalCon Then
                Throw New Exception
            ElseIf IsNothing(DBTrans) = False Then
                DBTrans.Rollback()
                DBTrans = Nothing

            End If
            Con.Dispose()
        Finally

        End Try
        Return RetRes
    End Function

    ''' <summary>
    ''' Selects the Serials matching the filters, using the same Criteria rules as GetDataTable,
    ''' then deletes them through the list overload in one transaction. Filters that match nothing
    ''' give an empty list, which returns True.
    ''' </summary>
    Public Function DeleteSomeItems(Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetRes As Boolean = False

        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)


        Dim ListLCExpDetails As New List(Of Int32)
        ' Only the Serial column is fetched. The blank optional arguments mean no paging, no row
        ' limit, no sort, no random order and no grouping.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable returns an empty DataSet when its query fails outside a transaction. That
        ' case is reported here as False, without trying any delete.
        If Ds.Tables.Count = 0 Then Return False
        For Each LCExpDetail As DataRow In Ds.Tables(0).Rows
            ListLCExpDetails.Add(LCExpDetail.Item(GetColumnName(EnumColumns.Serial)))
        Next

        If DeleteSomeItems(ListLCExpDetails, DBTrans) Then
            RetRes = True
        End If

        Return RetRes
    End Function

    ''' <summary>
    ''' Builds and runs one SELECT over LCExpDetails from the requested columns, filters, grouping
    ''' and sort. Every call starts from the base condition Serial&lt;&gt;0. With RowNumber enabled,
    ''' the query is wrapped in a CTE, and the result holds a second table with the total row count
    ''' for paging. Result tables are renamed d0, d1, and so on.
    ''' </summary>
    Public Function GetDataTable(Cols As List(Of EnumColumns),
 _
                              Filters As List(Of Criteria),
                              Optional ByVal RowNumber As RangeInfo = Nothing,
                              Optional ByVal ResultsCount As Int32 = 0,
 _
                              Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                              Optional ByVal RandomResults As Boolean = False,
                             Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet


        Dim RetDataSet As DataSet

        Dim SQLstr As New Text.StringBuilder
        Dim Params As New List(Of SqlParameter)
        Dim GetNumberedRows As Boolean = False
        ' Paging is used only when a RangeInfo is given and enabled. Otherwise ResultsCount
        ' becomes a plain TOP on the single select.
        If IsNothing(RowNumber) = False AndAlso RowNumber.Enable Then
            GetNumberedRows = True
        End If
        With SQLstr
            If GetNumberedRows Then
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

            ' In paging mode the trailing comma left by the column loop is kept, because
            ' Row_number() is appended as one more select column.
            If GetNumberedRows Then

                .Append("Row_number() over ( order by ")
                'order by
                Dim NoSortColumn As Boolean = True
                If IsNothing(SortColumns) = False Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text that starts with " order by ". The prefix is
                        ' cut off because OVER already supplies "order by". For example, " order
                        ' by [Amount] desc" becomes "[Amount] desc".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        NoSortColumn = False
                    End If
                Else
                    NoSortColumn = False
                End If
                ' NoSortColumn is True here only when sort columns were appended. Otherwise the
                ' ordering falls back to serial when grouping is absent or includes Serial, and
                ' else to the first requested column.
                If NoSortColumn = False Then
                    'sort by  serial
                    Dim Names As String() = [Enum].GetNames(GetType(EnumColumns))
                    For i As Int32 = 0 To Names.Length - 1
                        ' EnumColumns holds a member named Serial, so this match is found whenever
                        ' the grouping condition allows it. Cols(0) is needed only when grouping
                        ' excludes Serial.
                        If Names(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            NoSortColumn = True
                            Exit For
                        End If
                    Next

                    'sort by first column
                    If NoSortColumn = False Then .Append(GetColumnName(Cols(0)))

                End If



                ' The row number is exposed as a column named RowNumber, which the outer select
                ' filters and sorts on.
                .Append(") as 'RowNumber'")

            Else
                ' Outside paging mode, the comma after the last requested column is removed. For
                ' example, "select Lc,Amount," becomes "select Lc,Amount".
                .Remove(.Length - 1, 1)
            End If

            ' The always-true-for-real-rows condition Serial<>0 lets every filter start with its
            ' own " and " or " or " connector.
            .Append(" From [LCExpDetails] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters also fills Params with the SqlParameters its text refers to. They are
            ' attached to the command below.
            .Append(Getfilters(Filters, Params))

            'Group by
            If IsNothing(GroupBy) = False AndAlso GroupBy.Count > 0 Then
                ' Grouped queries must select only grouped columns or aggregates, as SQL Server
                ' requires, so Cols should match GroupBy here.
                .Append(" Group by ")
                For Each Col As EnumColumns In GroupBy
                    .Append(GetColumnName(Col)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If GetNumberedRows = False Then

                ' The ORDER BY goes at the end only for the plain query. In paging mode the order
                ' lives inside Row_number() instead.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")")
                .Append("select ")
                ' The CTE text captured here ends with ")select ", so it can be replayed after the
                ' page query to run a second statement over the same rows.
                Dim CTE As String = SQLstr.ToString

                ' In paging mode, TOP limits the outer page select, not the CTE, so at most
                ' ResultsCount of the rows in the range are returned.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(RowNumber.FromValue).Append(" and ").Append(RowNumber.ToValue)
                End If

                .Append(" order by RowNumber")
                ' Example with Cols {Lc} and range 11 to 20: "with tbl as (select Lc,Row_number()
                ' over ( order by serial) as 'RowNumber' From [LCExpDetails] where Serial<>0
                ' )select * from tbl where RowNumber between 11 and 20 order by RowNumber;"
                ' followed by the replayed CTE.
                .Append(";").Append(CTE)
                ' The second statement counts every filtered row, not just the page, so the caller
                ' gets the total in the RowsCount column of table d1.
                .Append(" count(*) as RowsCount from tbl")
            End If

        End With
        RetDataSet = New DataSet("D")

        Dim Con As SqlConnection = Nothing
        ' With a transaction, its connection is reused. SqlDataAdapter.Fill opens a closed private
        ' connection itself and closes it again afterwards.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(constr)
        Else
            Con = DBTrans.Connection
        End If
        Dim Com As New SqlCommand(SQLstr.ToString, Con)
        Using Com

            SQLstr = Nothing

            ' The same parameter objects serve both statements of a paging query, since both reuse
            ' the same CTE text.
            If Params.Count > 0 Then
                For Each Param As SqlParameter In Params
                    Com.Parameters.Add(Param)
                Next
                Params.Clear()
            End If
            Params = Nothing

            If IsNothing(DBTrans) = False Then
                Com.Transaction = DBTrans
            End If

            Using da As New SqlDataAdapter(Com)

                Try
                    da.Fill(RetDataSet)
                    ' Tables are renamed d0, d1, and so on in the order the statements return
                    ' them, so d0 is the data and d1 (paging only) the count.
                    For i As Int32 = 0 To RetDataSet.Tables.Count - 1
                        RetDataSet.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::LCExpDetails.GetDataTable")
                    ' Inside a transaction, the failure is rethrown with the full original text as
                    ' the message. Outside one, it is only logged, and an empty DataSet comes
                    ' back.
                    If IsNothing(DBTrans) = False Then
                        Throw New Exception(ex.ToString)
                    End If
                Finally
                End Try

            End Using
        End Using


        Return RetDataSet
    End Function

    ''' <summary>
    ''' Writes the pending changes of a DataTable back to LCExpDetails. Added rows are inserted,
    ''' Modified rows are updated by PrimaryColumn, and Deleted rows are removed by their original
    ''' Serial, all within one transaction. Row states are not accepted afterwards, so the caller
    ''' decides when to call AcceptChanges.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable,
                                    Columns As List(Of EnumColumns),
 _
                                    PrimaryColumn As EnumColumns,
 _
                                    Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        ' Two SQL templates are built once from Columns and reused for every row. For example,
        ' Columns {Lc, Amount} with PrimaryColumn Serial give "Insert Into LCExpDetails
        ' ([Lc],[Amount]) values (@Lc,@Amount); set @newcode=@@identity" and "Update LCExpDetails
        ' set Lc=@Lc,Amount=@Amount where Serial=@Serial".
        Dim SQLIns As New StringBuilder("Insert Into LCExpDetails (")
        Dim SQLUpd As New StringBuilder("Update LCExpDetails set ")
        Dim SqlVal As New StringBuilder

        For Each col As EnumColumns In Columns

            SQLIns.Append("[").Append(GetColumnName(col)).Append("]").Append(",")
            ' Under Option Strict Off, a non-zero Length counts as True, so the separating comma
            ' is added before every value name except the first.
            If SqlVal.Length Then
                SqlVal.Append(",")
            End If
            SqlVal.Append("@").Append(GetColumnName(col))

            SQLUpd.Append(GetColumnName(col)).Append("=@").Append(GetColumnName(col)).Append(",")
        Next

        SQLIns.Remove(SQLIns.Length - 1, 1)
        ' @@identity returns the identity value created by the insert, passed out through the
        ' @newcode output parameter.
        SQLIns.Append(") values (").Append(SqlVal.ToString).Append("); set @newcode=@@identity")
        SqlVal = Nothing
        SQLUpd.Remove(SQLUpd.Length - 1, 1)
        SQLUpd.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim RetVal As Boolean
        Dim Con As SqlConnection = Nothing
        Dim ExternalCon As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)

        Else
            Con = DBTrans.Connection
            ExternalCon = True
        End If

        Using com As New SqlCommand("", Con)

            Try

                ' Without a caller's transaction, one is opened here, so the whole table is saved
                ' or none of it is. Being ByRef, it is visible in the caller's variable until
                ' cleared.
                If ExternalCon = False Then
                    Con.Open()
                    DBTrans = Con.BeginTransaction

                End If

                com.Transaction = DBTrans
                ' Unchanged rows are skipped, and Detached rows never appear in Rows, so only the
                ' three handled states cause database work.
                For Each Dr As DataRow In Tablex.Rows
                    Select Case Dr.RowState
                        Case DataRowState.Modified, DataRowState.Added

                            ' The parameters are cleared and rebuilt for each row, because the
                            ' insert and update templates need different extra parameters.
                            If Dr.RowState = DataRowState.Added Then
                                com.CommandText = SQLIns.ToString
                            Else
                                com.CommandText = SQLUpd.ToString
                            End If

                            With com.Parameters
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(Col), Dr.Item(GetColumnName(Col)))
                                Next
                                ' Inserts get the @newcode output for the generated key. Updates
                                ' get the primary column value for their WHERE clause.
                                If Dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Dr.Item(GetColumnName(PrimaryColumn)))
                                End If

                            End With

                            com.ExecuteNonQuery()

                            ' The new key is written into the row's Serial column, so the
                            ' DataTable holds the database key after the save.
                            If Dr.RowState = DataRowState.Added Then Dr.Item(GetColumnName(EnumColumns.Serial)) = com.Parameters.Item("@newcode").Value

                        Case DataRowState.Deleted
                            ' A Deleted row's current values cannot be read, so its Serial is
                            ' taken from the Original version. Passing the transaction makes a
                            ' failed delete throw and roll back the whole save.
                            DeleteItem(Dr.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next

                If ExternalCon = False Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If

                RetVal = True
            Catch ex As Exception
                LogError(ex, " ::LCExpDetails.UpdateDataTable")
                RetVal = False
                ' With a caller's transaction, the error is thrown on, and the caller must roll
                ' back. With its own transaction, it is rolled back here and False is returned.
                If ExternalCon Then

                    Throw New Exception
                ElseIf IsNothing(DBTrans) = False Then
                    DBTrans.Rollback()
                    DBTrans = Nothing

                End If
                Con.Dispose()
            Finally
            End Try

        End Using
        Return RetVal

    End Function

    ''' <summary>
    ''' Runs GetDataTable without a transaction and turns each row of the first table into an
    ''' LCExpDetailInfo. Only the fields named in Cols are filled, and others keep their defaults.
    ''' Returns Nothing on any failure, including the empty DataSet GetDataTable gives after a
    ''' failed query.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns),
 _
                                   ByVal Filters As List(Of Criteria),
                                   Optional ByVal RowNumber As RangeInfo = Nothing,
                                   Optional ByVal ResultsCount As Int32 = 0,
 _
                                   Optional ByVal SortColumns As List(Of SortColumn) = Nothing,
                                  Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of LCExpDetailInfo)
        Dim RetList As New List(Of LCExpDetailInfo)

        Try

            ' RandomResults is always False here. In paging mode, only d0 is read, so the
            ' RowNumber column and the count table are ignored.
            For Each Dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, , GroupBy).Tables(0).Rows
                Dim Obj As New LCExpDetailInfo
                ' Fields are mapped by the requested column list, not by the DataTable's columns,
                ' so each requested column must be present in the row.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Serial
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Serial = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Lc
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Lc = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Imetype
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Imetype = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Imexpcategory
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Imexpcategory = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Amount
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Amount = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Estamount
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Estamount = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Servernow = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Scode
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Scode = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Precentage
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Precentage = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Qty
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Qty = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Itemcode
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Itemcode = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Packsize
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Packsize = Dr.Item(GetColumnName(Col))
                        Case EnumColumns.Packcode
                            If Not IsDBNull(Dr.Item(GetColumnName(Col))) Then Obj.Packcode = Dr.Item(GetColumnName(Col))
                    End Select
                Next
                RetList.Add(Obj)
            Next

        Catch ex As Exception
            LogError(ex, " :: LCExpDetails.GetListDataObj")
            RetList = Nothing
        End Try

        Return RetList
    End Function

    ''' <summary>
    ''' Builds an LCExpDetailInfo from the given values without touching the database or the cache.
    ''' </summary>
    Public Function GetObject(Serial As Int32,
Lc As Int32,
Imetype As Int32,
Imexpcategory As Int32,
Amount As Decimal,
Estamount As Decimal,
Servernow As DateTime,
Scode As Int32,
Precentage As Decimal,
Qty As Decimal,
Itemcode As Int32,
Packsize As Decimal,
Packcode As Int32) As LCExpDetailInfo
        Dim RetObj As New LCExpDetailInfo

        With RetObj
            .Serial = Serial
            .Lc = Lc
            .Imetype = Imetype
            .Imexpcategory = Imexpcategory
            .Amount = Amount
            .Estamount = Estamount
            .Servernow = Servernow
            .Scode = Scode
            .Precentage = Precentage
            .Qty = Qty
            .Itemcode = Itemcode
            .Packsize = Packsize
            .Packcode = Packcode
        End With

        Return RetObj
    End Function


    ''' <summary>
    ''' The default property, so dao(serial) reads the Lc of that row. The getter answers from the
    ''' cache when it holds this Serial, and otherwise loads the row, replacing the cache. The
    ''' setter updates one column and then the cache.
    ''' </summary>
    Default Property Lc(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Lc
            ' On a cache miss, LoadItem runs with UpdateInternalObj True, so the loaded row
            ' becomes the cache. CheckLoaded receives LoadItem's result, which may be Nothing
            ' after a failed read.
            Return CheckLoaded(LoadItem(Serial), Serial).Lc
        End Get

        Set(ByVal value As Int32)


            ' With UpdateDB False, only the cached copy changes, and only if it holds this Serial.
            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Lc)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    ' Serial is an Int32, so it is written into the SQL text as a plain number.
                    ' The new value itself is passed as a parameter.
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        ' The parameter is named after the column, for example "@Lc", matching the
                        ' "=@Lc" placeholder built above.
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            ' Inside a caller's transaction, the error is wrapped with the
                            ' original as the inner exception and not logged. With a private
                            ' connection, it is logged and rethrown unchanged. Either way, the
                            ' cache is not updated.
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Lc")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            ' The cache is patched only when it already holds this Serial. A setter never loads a
            ' row into the cache.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Lc = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Imetype of one row, using the same cache, connection and error rules as the
    ''' Lc property.
    ''' </summary>
    Property Imetype(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Imetype
            Return CheckLoaded(LoadItem(Serial), Serial).Imetype
        End Get

        Set(ByVal value As Int32)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Imetype)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Imetype")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Imetype = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Imexpcategory of one row, using the same cache, connection and error rules
    ''' as the Lc property.
    ''' </summary>
    Property Imexpcategory(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Imexpcategory
            Return CheckLoaded(LoadItem(Serial), Serial).Imexpcategory
        End Get

        Set(ByVal value As Int32)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Imexpcategory)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Imexpcategory")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Imexpcategory = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Amount of one row, using the same cache and transaction rules as the Lc
    ''' property, with a Decimal value.
    ''' </summary>
    Property Amount(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Amount
            Return CheckLoaded(LoadItem(Serial), Serial).Amount
        End Get

        Set(ByVal value As Decimal)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Amount)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Amount")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Amount = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Estamount of one row, using the same cache and transaction rules as the Lc
    ''' property, with a Decimal value.
    ''' </summary>
    Property Estamount(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Estamount
            Return CheckLoaded(LoadItem(Serial), Serial).Estamount
        End Get

        Set(ByVal value As Decimal)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Estamount)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Estamount")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Estamount = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Servernow of one row. This is the only member here that writes that column,
    ''' since SaveData does not send it.
    ''' </summary>
    Property Servernow(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As DateTime

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Servernow
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get

        Set(ByVal value As DateTime)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Servernow)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Servernow")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Scode of one row, using the same cache, connection and error rules as the Lc
    ''' property.
    ''' </summary>
    Property Scode(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Scode
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get

        Set(ByVal value As Int32)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Scode)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Scode")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Precentage of one row, using the same cache and transaction rules as the Lc
    ''' property, with a Decimal value.
    ''' </summary>
    Property Precentage(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Precentage
            Return CheckLoaded(LoadItem(Serial), Serial).Precentage
        End Get

        Set(ByVal value As Decimal)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Precentage)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Precentage")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Precentage = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Qty of one row, using the same cache and transaction rules as the Lc
    ''' property, with a Decimal value.
    ''' </summary>
    Property Qty(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Qty
            Return CheckLoaded(LoadItem(Serial), Serial).Qty
        End Get

        Set(ByVal value As Decimal)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Qty)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Qty")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Qty = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Itemcode of one row, using the same cache, connection and error rules as the
    ''' Lc property.
    ''' </summary>
    Property Itemcode(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Itemcode
            Return CheckLoaded(LoadItem(Serial), Serial).Itemcode
        End Get

        Set(ByVal value As Int32)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Itemcode)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Itemcode")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Itemcode = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Packsize of one row, using the same cache and transaction rules as the Lc
    ''' property, with a Decimal value.
    ''' </summary>
    Property Packsize(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Packsize
            Return CheckLoaded(LoadItem(Serial), Serial).Packsize
        End Get

        Set(ByVal value As Decimal)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Packsize)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Packsize")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packsize = value
            End If


        End Set

    End Property

    ''' <summary>
    ''' Reads or writes Packcode of one row, using the same cache, connection and error rules as the
    ''' Lc property.
    ''' </summary>
    Property Packcode(Serial As Int32, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Int32

        Get
            If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then Return DataObj.Packcode
            Return CheckLoaded(LoadItem(Serial), Serial).Packcode
        End Get

        Set(ByVal value As Int32)


            If UpdateDB Then
                Dim SQLstr As New StringBuilder("Update LCExpDetails set ")
                With SQLstr
                    Dim ColName As String = GetColumnName(EnumColumns.Packcode)
                    .Append("[").Append(ColName).Append("]").Append("=@").Append(ColName)
                    .Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                    Dim Con As SqlConnection = Nothing

                    Dim ExternalCon As Boolean = False
                    If IsNothing(DBTrans) Then
                        Con = New SqlConnection(ConStr)
                    Else
                        Con = DBTrans.Connection
                        ExternalCon = True
                    End If

                    Using com As New SqlCommand(SQLstr.ToString, Con)
                        SQLstr = Nothing
                        com.Parameters.AddWithValue("@" & ColName, value)
                        Try
                            If ExternalCon Then
                                com.Transaction = DBTrans
                            Else
                                Con.Open()
                            End If

                            com.ExecuteNonQuery()
                            If ExternalCon = False Then Con.Close()
                        Catch ex As Exception
                            If ExternalCon Then
                                Throw New Exception(ex.Message, ex)
                            Else
                                LogError(ex, " ::LCExpDetails.Packcode")
                                Throw
                            End If
                        Finally
                            If ExternalCon = False Then Con.Dispose()
                        End Try

                    End Using
                End With

            End If

            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Packcode = value
            End If


        End Set

    End Property


    ''' <summary>
    ''' Maps each EnumColumns member to its column name. The result is used as SQL column text,
    ''' reader keys and "@" parameter names, including those of the AddLCExpDetail procedure, so a
    ''' change here renames all of them.
    ''' </summary>
    Public Function GetColumnName(Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Serial
                Return "Serial"

            Case EnumColumns.Lc
                Return "Lc"

            Case EnumColumns.Imetype
                Return "Imetype"

            Case EnumColumns.Imexpcategory
                Return "Imexpcategory"

            Case EnumColumns.Amount
                Return "Amount"

            Case EnumColumns.Estamount
                Return "Estamount"

            Case EnumColumns.Servernow
                Return "Servernow"

            Case EnumColumns.Scode
                Return "Scode"

            Case EnumColumns.Precentage
                Return "Precentage"

            Case EnumColumns.Qty
                Return "Qty"

            Case EnumColumns.Itemcode
                Return "Itemcode"

            Case EnumColumns.Packsize
                Return "Packsize"

            Case EnumColumns.Packcode
                Return "Packcode"

            ' NoColumnName yields an empty name. Getfilters relies on this to emit a criterion
            ' with no column, for example a bare bracket or raw value.
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                ' Any other value, such as an unnamed integer cast to EnumColumns, falls back to
                ' its ToString text.
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds an ORDER BY clause from the sort list. For example, [Amount desc, Lc] gives " order
    ''' by [Amount] desc,[Lc]". With RandomResults, newid() is added as a further key, or used
    ''' alone. With neither, an empty string is returned.
    ''' </summary>
    Private Function GetSortQuery(SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SQL As New StringBuilder
        With SQL
            If IsNothing(SortCols) = False AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If


            ' When sort columns exist, newid() only randomises rows that tie on them. Without sort
            ' columns, the whole order becomes random.
            If RandomResults Then
                If SQL.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If

            End If

        End With

        Return SQL.ToString
    End Function

    ''' <summary>
    ''' Turns the criteria list into SQL text appended after "where Serial&lt;&gt;0", adding the
    ''' SqlParameters it uses to PList. Each criterion contributes its own connector, optional
    ''' brackets, column, operator and value, in list order, so callers must supply connectors and
    ''' balanced brackets themselves.
    ''' </summary>
    Private Function Getfilters(Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim SQLstr As New StringBuilder
        If IsNothing(Filters) = False Then
            With SQLstr
                Dim AddCriteria As Boolean = True
                For Each Col As Criteria In Filters
                    AddCriteria = True
                    ' A range criterion whose RangeInfo is disabled is skipped entirely, including
                    ' its connector and any bracket it carries.
                    If Col.DataType = EnumDataType.RangeValues AndAlso IsNothing(Col.KeyValue) = False Then
                        AddCriteria = CType(Col.KeyValue, RangeInfo).Enable
                    End If

                    If AddCriteria Then
                        ' The connector comes first, so the first criterion normally uses And_ to
                        ' join the Serial<>0 base condition. Empty_ adds nothing, for a criterion
                        ' that follows an open bracket.
                        Select Case Col.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case Col.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        ' For Contains, the operator text from GetOperation is written before the
                        ' column, as a function call wrapping column and value.
                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(GetOperation(Col.Operation)).Append("(")
                        End Select

                        ' A NoColumnName criterion writes no column, leaving only operator and
                        ' value.
                        Select Case Col.ColName
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(Col.ColName))
                        End Select


                        ' Contains separates column and search text with a comma. NO_Operation
                        ' writes no operator at all.
                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(Col.Operation))

                        End Select

                        Select Case Col.DataType
                            Case EnumDataType.Txt
                                Select Case Col.Operation
                                    Case EnumOperation.Contains
                                        ' Text values are always parameters, named after the
                                        ' column plus the current list size. For example, the
                                        ' first text filter on Lc becomes @Lc0. Contains text is
                                        ' first rewritten by GetSearchQuery.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Col.ColName) & PList.Count, GetSearchQuery(Col.KeyValue.ToString, Col.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(Col.ColName) & PList.Count, Col.KeyValue.ToString))
                                End Select
                                ' PList.Count - 1 is the index of the parameter just added, so the
                                ' placeholder matches its name.
                                .Append("@").Append(GetColumnName(Col.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' A list of integers is written into the SQL text, through
                                ' GetSerialsStrFromList, rather than as parameters.
                                .Append(GetSerialsStrFromList(Col.KeyValue))
                            Case EnumDataType.Int
                                ' Int values are written straight into the text as numbers, after
                                ' conversion with CInt.
                                .Append(CInt(Col.KeyValue))
                            Case EnumDataType.RangeValues
                                If AddCriteria Then
                                    With CType(Col.KeyValue, RangeInfo)
                                        ' A range adds two parameters joined by " And ". For
                                        ' example, with two parameters already in the list, this
                                        ' writes "@f2 And @f3".
                                        SQLstr.Append(AddFilterParam(.FromValue, PList)).Append(" And ").Append(AddFilterParam(.ToValue, PList))
                                    End With
                                End If
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type becomes one @f parameter. Its name uses the
                                ' same running count as text parameters, so names do not collide.
                                .Append(AddFilterParam(Col.KeyValue, PList))
                        End Select

                        ' Closes the Contains call before any closing bracket of the criterion.
                        Select Case Col.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Col.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If


                Next
            End With
        End If
        Return SQLstr.ToString
    End Function

    Private Function AddFilterParam(Value As Object, PList As List(Of SqlParameter)) As String
        Dim Param As New SqlParameter()
        Param.ParameterName = "@f" & PList.Count
        ' A Nothing value is sent as DBNull, since ADO.NET sends no value for a parameter whose
        ' Value is Nothing.
        Param.Value = If(Value, DBNull.Value)
        PList.Add(Param)
        Return Param.ParameterName
    End Function

    ''' <summary>
    ''' Rewrites free text into a full-text search condition. Words are joined with And or Or
    ''' according to ContainsType, but words inside a double-quoted phrase are joined with near. For
    ''' example, 'red "big box"' with And_ gives 'red And "big near box"'.
    ''' </summary>
    Private Function GetSearchQuery(Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim SQL As New StringBuilder
        Dim Words() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim WordIndex As Int32 = 0
        Dim ExactMatch As Boolean = False
        With SQL
            While WordIndex < Words.Length
                ' Under Option Strict Off, a non-zero WordIndex counts as True, so no connector
                ' precedes the first word.
                If WordIndex Then
                    If ExactMatch Then
                        ' Inside a phrase, near is skipped next to a word that is only a quote
                        ' mark, so a standalone quote is not joined to its neighbour.
                        If Words(WordIndex - 1) <> """" And Words(WordIndex) <> """" Then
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
                ' A word with an odd number of double quotes opens or closes a phrase. The flag
                ' changes after the connector for this word is chosen, so the opening word itself
                ' still gets And or Or.
                If (Words(WordIndex).Length - Words(WordIndex).Replace("""", "").Length) Mod 2 = 1 Then 'DoubleQuotes
                    If ExactMatch Then
                        ExactMatch = False
                    Else
                        ExactMatch = True
                    End If
                End If
                SQL.Append(Words(WordIndex))
                WordIndex += 1
            End While 'End of WHILE process each word of the string
        End With
        Return SQL.ToString
    End Function

    ''' <summary>
    ''' Removes listed common English words, single letters and single digits as whole words,
    ''' case-insensitively, then collapses whitespace and trims. For example, "the red box" becomes
    ''' " red box" and then "red box".
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        Const NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8" _
       & "|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did" _
       & "|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if" _
       & "|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now" _
       & "|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such" _
       & "|take|than|that|the|their|them|then|there|these|" _
       & "they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when" _
       & "|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s" _
       & "|t|u|v|w|x|y|z)\b\s?"
        ' The optional \s? on both sides removes a space along with each word, and the replacement
        ' space keeps neighbouring words apart.
        Dim result As String = Regex.Replace(s, NoiseWords, " ", RegexOptions.IgnoreCase)
        result = Regex.Replace(result, "\s+", " ") ' replace multiple spaces with just one space
        Return result.Trim()
    End Function


#Region "   IDisposable Support  "
    ' To detect redundant calls
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Only the cached record is released. Connections are never held between calls, so there
        ' is nothing else to close.
        If Not Me.disposedValue Then
            DataObj = Nothing

        End If
        Me.disposedValue = True
    End Sub

#Region "IDisposable Support"
    ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        ' Dispose(True) has already released everything, so finalization is suppressed.
        GC.SuppressFinalize(Me)
    End Sub
#End Region
#End Region

    ''' <summary>
    ''' One filter term for Getfilters: a column, how its value is written (DataType), the value,
    ''' the operator, the connector to the previous term, an optional bracket, and, for Contains,
    ''' how search words are joined.
    ''' </summary>
    Public Class Criteria


        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' KeyValue starts as a bare Object, not Nothing. The Txt path calls ToString on it, so a
        ''' Nothing value set there later would throw.
        ''' </summary>
        Public KeyValue As New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' ContainsType is only read for Contains text filters, where GetSearchQuery uses it to
        ''' join words with And or Or.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or


        Sub New()

        End Sub


        ''' <summary>
        ''' The defaults make a term an And-joined, unbracketed condition whose Contains words are
        ''' also joined with And.
        ''' </summary>
        Sub New(Column As EnumColumns,
        DataType_ As EnumDataType,
        Value As Object,
        Operation_ As EnumOperation,
        Optional ByVal CondType As EnumCondition_And_Or = EnumCondition_And_Or.And_,
        Optional ConditionPosition As EnumConditionPosition = EnumConditionPosition.NoBrackets,
        Optional ByVal ContainsSearchType As EnumCondition_And_Or = EnumCondition_And_Or.And_)
            MyBase.New()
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
    ''' One ORDER BY key for GetSortQuery, with ascending as the default direction.
    ''' </summary>
    Public Class SortColumn

        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Sub New(Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub

    End Class


    ''' <summary>
    ''' The columns of LCExpDetails, used to choose select, filter, sort, group and update columns.
    ''' GetColumnName turns each one into its SQL name.
    ''' </summary>
    Enum EnumColumns


        Serial
        Lc
        Imetype
        Imexpcategory
        Amount
        Estamount
        Servernow

        Scode
        Precentage
        Qty
        Itemcode
        Packsize
        Packcode

        ''' <summary>
        ''' Not a table column. It maps to an empty name and lets a filter term carry no column.
        ''' </summary>
        NoColumnName

    End Enum

End Class
