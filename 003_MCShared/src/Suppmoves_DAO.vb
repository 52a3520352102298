' Reads and writes rows of the Suppmoves table in SQL Server, keyed by the integer Serial column,
' through one data-access class and its nested helper types. LoadItem fills a suppmoveInfo from
' one row and keeps it as a shared cache, which the per-column properties read from and keep in
' step when they write a single column. SaveData inserts or updates a whole row, the delete
' methods and UpdateDataTable work row by row inside one transaction, and GetDataTable turns
' column lists, Criteria filters, sort, grouping and paging options into one SQL select that
' GetListDataObj and the filter-based delete reuse. Each method that takes an optional
' SqlTransaction runs on that transaction's connection when one is given and otherwise uses a
' connection of its own from ConStr, and all SQL column names come from GetColumnName.
Option Explicit On
Imports System
Imports System.Data
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text


''' <summary>
''' Data access for the Suppmoves table on top of SoftexDAO, from which this class takes ConStr,
''' LogError and the SaveResult and Result types; disposing an instance only drops the cached row.
''' </summary>
Public Class Suppmoves_DAO
    Inherits SoftexDAO
    Implements IDisposable

	''' <summary>
	''' This is a single cached row shared by all the column properties. Their getters read it
	''' only for the Serial it holds, and their setters update it only for that Serial.
	''' </summary>
	Private DataObj As suppmoveInfo = Nothing
	''' <summary>
	''' Set by the first Dispose call, after which later calls skip clearing the cache.
	''' </summary>
	Private disposedValue As Boolean = False

	''' <summary>
	''' Both arguments go straight to SoftexDAO; the methods here open their connections from the
	''' base's ConStr.
	''' </summary>
	Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
		MyBase.New(_ConStr, _DBName)
	End Sub

	 ''' <summary>
	 ''' Returns a new suppmoveInfo for the row with this Serial in one of three shapes: filled when
	 ''' the row exists, all defaults with Serial 0 when no row matches, and Nothing when the query
	 ''' throws. It takes no transaction, so it always reads on a fresh connection and never joins a
	 ''' caller's transaction.
	 ''' </summary>
	 Public Function LoadItem(ByVal Serial as Integer, Optional ByVal UpdateInternalObj As Boolean = True) As suppmoveInfo
        Dim item As New suppmoveInfo

        Using Dbcon As New SqlConnection(ConStr)

            ' select * returns every column; each value below is fetched by name, so the column
            ' order in the table does not matter, and the Serial filter travels as a parameter.
            Using Dbcmd As New SqlCommand("select * from [Suppmoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Dbcon)
                Dbcmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Dbcon.Open()
                   Dim DbDataReader As SqlDataReader = Dbcmd.ExecuteReader()
					
                    ' Only the first row of the result is read.
                    If DbDataReader.Read() Then
                        ' Serial is copied from the argument and only when a row was found, so an
                        ' item for a missing row keeps Serial 0 and a later getter for the
                        ' requested Serial reloads instead of using it.
                        item.Serial = Serial
                        ' Every column follows the same rule: a database NULL leaves the field at
                        ' its suppmoveInfo default (0 for numbers, "" for Movetext, the default
                        ' Date for Servernow), and any other value is converted with CInt, CStr,
                        ' CDec or CDate to the field's type.
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Movedate))) Then
                            item.Movedate = CInt(DbDataReader(GetColumnName(EnumColumns.Movedate)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Supplier))) Then
                            item.Supplier = CInt(DbDataReader(GetColumnName(EnumColumns.Supplier)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Document))) Then
                            item.Document = CInt(DbDataReader(GetColumnName(EnumColumns.Document)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Safemove))) Then
                            item.Safemove = CInt(DbDataReader(GetColumnName(EnumColumns.Safemove)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Movetext))) Then
                            item.Movetext = CStr(DbDataReader(GetColumnName(EnumColumns.Movetext)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Invoices))) Then
                            item.Invoices = CDec(DbDataReader(GetColumnName(EnumColumns.Invoices)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Payments))) Then
                            item.Payments = CDec(DbDataReader(GetColumnName(EnumColumns.Payments)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Returned))) Then
                            item.Returned = CDec(DbDataReader(GetColumnName(EnumColumns.Returned)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Discount))) Then
                            item.Discount = CDec(DbDataReader(GetColumnName(EnumColumns.Discount)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Movecode))) Then
                            item.Movecode = CInt(DbDataReader(GetColumnName(EnumColumns.Movecode)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Guard))) Then
                            item.Guard = CInt(DbDataReader(GetColumnName(EnumColumns.Guard)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Bankmove))) Then
                            item.Bankmove = CInt(DbDataReader(GetColumnName(EnumColumns.Bankmove)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Sourcedoc))) Then
                            item.Sourcedoc = CInt(DbDataReader(GetColumnName(EnumColumns.Sourcedoc)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Recno))) Then
                            item.Recno = CInt(DbDataReader(GetColumnName(EnumColumns.Recno)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Adjustment))) Then
                            item.Adjustment = CInt(DbDataReader(GetColumnName(EnumColumns.Adjustment)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Servernow))) Then
                            ' Servernow is converted with CDate; a NULL leaves the default Date
                            ' value in place.
                            item.Servernow = CDate(DbDataReader(GetColumnName(EnumColumns.Servernow)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Groupkey))) Then
                            item.Groupkey = CInt(DbDataReader(GetColumnName(EnumColumns.Groupkey)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Coin))) Then
                            item.Coin = CInt(DbDataReader(GetColumnName(EnumColumns.Coin)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Coinrate))) Then
                            item.Coinrate = CDec(DbDataReader(GetColumnName(EnumColumns.Coinrate)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Cc))) Then
                            item.Cc = CInt(DbDataReader(GetColumnName(EnumColumns.Cc)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Activity))) Then
                            item.Activity = CInt(DbDataReader(GetColumnName(EnumColumns.Activity)))
                        End If
                        If Not IsDBNull(DbDataReader(GetColumnName(EnumColumns.Scode))) Then
                            item.Scode = CInt(DbDataReader(GetColumnName(EnumColumns.Scode)))
                        End If
                    End If
					' The reader is closed before the connection; if anything above throws, the
					' Using blocks still dispose the command and the connection.
					DbDataReader.Close()
                    DbDataReader = Nothing

                    Dbcon.Close()
                Catch ex As Exception
                    ' Any failure, including a conversion error on one column, discards the partly
                    ' filled item, so the caller gets Nothing instead of a half-loaded row.
                    LogError(ex, " :: Suppmoves.LoadItem")
                    item = Nothing
                End Try
            End Using
        End Using

        ' The cache is replaced even when the load failed or found nothing. The property getters
        ' then return values from this object only for the Serial it holds.
        If UpdateInternalObj Then DataObj = item
        Return item

    End Function

    ''' <summary>
    ''' Saves a whole row: Serial 0 inserts a new one, any other Serial updates that row. Every
    ''' column but Serial and Servernow is written from the arguments, so each call overwrites all
    ''' of them. The SaveResult is finished with the saved Serial on success, or with 0 and a Result
    ''' code on failure; database failures are not raised, even inside a caller's transaction, so a
    ''' caller holding DBTrans must check the result before committing. DBTrans is ByRef but is not
    ''' reassigned here.
    ''' </summary>
    Public Function SaveData(ByVal Serial as Integer,ByVal Movedate as Integer,ByVal Supplier as Integer,ByVal Document as Integer,ByVal Safemove as Integer,ByVal Movetext as String,ByVal Invoices as Decimal,ByVal Payments as Decimal,ByVal Returned as Decimal,ByVal Discount as Decimal,ByVal Movecode as Integer,ByVal Guard as Integer,ByVal Bankmove as Integer,ByVal Sourcedoc as Integer,ByVal Recno as Integer,ByVal Adjustment as Integer,ByVal Groupkey as Integer,ByVal Coin as Integer,ByVal Coinrate as Decimal,ByVal Cc as Integer,ByVal Activity as Integer,ByVal Scode as Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim savedRes As New SoftexDAO.SaveResult

        Dim Dbcon As SqlConnection = Nothing
        Dim UseOpenTrans As Boolean = False

        ' In a one-line If, both statements after Else belong to the Else branch, so UseOpenTrans
        ' becomes True only when a transaction was passed; this method then never opens or closes
        ' that transaction's connection.
        If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection : UseOpenTrans = True
        Dim sqlTxt As New Text.StringBuilder


        ' For example Serial 0 builds the insert below, while Serial 12 builds an update that ends
        ' "where Serial=@Serial" and touches only the row with Serial 12.
        If Serial = 0 Then
            ' The column list and the Values list must stay in the same order. After the insert,
            ' "set @newcode=@@identity" copies the last identity value made in this session into
            ' the output parameter.
            sqlTxt.Append("Insert Into Suppmoves ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Supplier)).Append("],[").Append(GetColumnName(EnumColumns.Document)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Invoices)).Append("],[").Append(GetColumnName(EnumColumns.Payments)).Append("],[").Append(GetColumnName(EnumColumns.Returned)).Append("],[").Append(GetColumnName(EnumColumns.Discount)).Append("],[").Append(GetColumnName(EnumColumns.Movecode)).Append("],[").Append(GetColumnName(EnumColumns.Guard)).Append("],[").Append(GetColumnName(EnumColumns.Bankmove)).Append("],[").Append(GetColumnName(EnumColumns.Sourcedoc)).Append("],[").Append(GetColumnName(EnumColumns.Recno)).Append("],[").Append(GetColumnName(EnumColumns.Adjustment)).Append("],[").Append(GetColumnName(EnumColumns.Groupkey)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Cc)).Append("],[").Append(GetColumnName(EnumColumns.Activity)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("]) Values (@Movedate,@Supplier,@Document,@Safemove,@Movetext,@Invoices,@Payments,@Returned,@Discount,@Movecode,@Guard,@Bankmove,@Sourcedoc,@Recno,@Adjustment,@Groupkey,@Coin,@Coinrate,@Cc,@Activity,@Scode) set @newcode=@@identity")
        Else
            sqlTxt.Append("UPDATE Suppmoves SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Supplier)).Append("]= @Supplier,[").Append(GetColumnName(EnumColumns.Document)).Append("]= @Document,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Invoices)).Append("]= @Invoices,[").Append(GetColumnName(EnumColumns.Payments)).Append("]= @Payments,[").Append(GetColumnName(EnumColumns.Returned)).Append("]= @Returned,[").Append(GetColumnName(EnumColumns.Discount)).Append("]= @Discount,[").Append(GetColumnName(EnumColumns.Movecode)).Append("]= @Movecode,[").Append(GetColumnName(EnumColumns.Guard)).Append("]= @Guard,[").Append(GetColumnName(EnumColumns.Bankmove)).Append("]= @Bankmove,[").Append(GetColumnName(EnumColumns.Sourcedoc)).Append("]= @Sourcedoc,[").Append(GetColumnName(EnumColumns.Recno)).Append("]= @Recno,[").Append(GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment,[").Append(GetColumnName(EnumColumns.Groupkey)).Append("]= @Groupkey,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Cc)).Append("]= @Cc,[").Append(GetColumnName(EnumColumns.Activity)).Append("]= @Activity,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode where Serial=@Serial")
        End If

        Using Dbcmd As New SqlCommand(sqlTxt.ToString, Dbcon)
            sqlTxt = Nothing
            Dbcmd.CommandType = CommandType.Text


            With Dbcmd.Parameters()
                ' @Serial is added for both statements; the insert text never uses it, and the
                ' update uses it in its where clause.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                ' The placeholders in the SQL text are typed out literally, so each name built
                ' here must match them; "@" & GetColumnName(EnumColumns.Movedate) gives
                ' "@Movedate".
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Supplier), Supplier)
                .AddWithValue("@" & GetColumnName(EnumColumns.Document), Document)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Invoices), Invoices)
                .AddWithValue("@" & GetColumnName(EnumColumns.Payments), Payments)
                .AddWithValue("@" & GetColumnName(EnumColumns.Returned), Returned)
                .AddWithValue("@" & GetColumnName(EnumColumns.Discount), Discount)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movecode), Movecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Guard), Guard)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bankmove), Bankmove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sourcedoc), Sourcedoc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Recno), Recno)
                .AddWithValue("@" & GetColumnName(EnumColumns.Adjustment), Adjustment)
                .AddWithValue("@" & GetColumnName(EnumColumns.Groupkey), Groupkey)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Activity), Activity)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                ' The output parameter is declared for the update too; it stays unset there and is
                ' read only when Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With

            If UseOpenTrans Then Dbcmd.Transaction = DBTrans
            Try
                ' Only a connection this call created is opened here; a joined one is used as the
                ' caller left it.
                If Not UseOpenTrans Then Dbcon.Open()
                Dbcmd.ExecuteNonQuery()
                ' Example: an insert whose identity comes back as 57 turns Serial into 57 and the
                ' result is finished with 57. If the insert yields no identity value, CInt of a
                ' DBNull throws and the general handler finishes with Error_. An update keeps the
                ' passed Serial even when no row had it, since the affected-row count is ignored.
                If Serial = 0 Then Serial = CInt(Dbcmd.Parameters("@newcode").Value)
                If Not UseOpenTrans Then Dbcon.Close()

                Call savedRes.Finish(Serial)
            Catch sqlex As SqlException
                LogError(sqlex, " ::Suppmoves.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, reported as
                ' SavedBefore; every other SqlException becomes Error_. Both carry Serial 0.
                If sqlex.Number = 2601 Then
                    Call savedRes.Finish(0, SoftexDAO.Result.SavedBefore)
                Else
                    Call savedRes.Finish(0, SoftexDAO.Result.Error_)
                End If

            Catch ex As Exception
                ' Exceptions that are not SqlException, such as a failed cast of the identity
                ' value, also finish with Serial 0 and Error_.
                LogError(ex, " ::Suppmoves.SaveData")
                Call savedRes.Finish(0, SoftexDAO.Result.Error_)
            Finally
                ' Only a connection this call created is disposed; a caller's transaction and its
                ' connection stay open for the caller to commit or roll back.
                If Not UseOpenTrans Then Dbcon.Dispose()
            End Try
        End Using
        Return savedRes
    End Function

    ''' <summary>
    ''' Deletes the row with this Serial and reports Success whenever the statement ran, including
    ''' when no row matched. Outside a transaction a failure returns Error_; inside one it is
    ''' raised, which is what lets DeleteSomeItems and UpdateDataTable abandon the whole batch.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial as Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteSuppmove
        ' Nothing for an enum is its zero member, which is Error_, the first member of
        ' EnumDeleteSuppmove.
        Dim resD As EnumDeleteSuppmove = Nothing


        Dim Dbcon As SqlConnection = Nothing
        Dim UseOpenTrans As Boolean = False

        ' Same rule as in SaveData: the Else branch both takes the transaction's connection and
        ' sets UseOpenTrans.
        If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection : UseOpenTrans = True
        Using Dbcmd As New SqlCommand("DELETE FROM Suppmoves WHERE Serial=@Serial", Dbcon)
            Dbcmd.CommandType = CommandType.Text
            With Dbcmd.Parameters()
                .AddWithValue("@Serial", Serial)
            End With


            Try

                ' A command on a connection with a pending transaction must be enlisted in it, so
                ' the transaction is attached only when joining; an owned connection is opened
                ' here instead and runs the delete with no transaction.
                If UseOpenTrans Then
                    Dbcmd.Transaction = DBTrans
                Else
                    Dbcon.Open()
                End If
                Dbcmd.ExecuteNonQuery()
                If Not UseOpenTrans Then Dbcon.Close()

                resD = EnumDeleteSuppmove.Success
            Catch ex As Exception
                LogError(ex, " ::Suppmoves.DeleteItem")
                ' The raised exception is new, carries no message and does not wrap the original,
                ' so the details of the failure are passed only to LogError.
                If UseOpenTrans Then Throw New Exception()
                resD = EnumDeleteSuppmove.Error_


            Finally
                ' The owned connection is disposed on both the success and the failure path; a
                ' joined connection is left for the transaction's owner.
                If Not UseOpenTrans Then Dbcon.Dispose()
            End Try

        End Using
        Return resD


    End Function

    ''' <summary>
    ''' Deletes every Serial in the list as one unit: either all rows go or, on any failure, none
    ''' do. With no transaction given it opens a connection and begins its own; with one it joins it
    ''' and raises on failure. An empty list commits an empty transaction and returns True, and a
    ''' list of Nothing fails in the loop. Duplicate serials are harmless, since a second delete of
    ''' the same Serial just matches no row.
    ''' </summary>
    Public Function DeleteSomeItems(Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim suc As Boolean = False

        Dim Dbcon As SqlConnection = Nothing
        Dim UseOpenTrans As Boolean = False

        If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection : UseOpenTrans = True
        Try
            If Not UseOpenTrans Then
                Dbcon.Open()
                ' DBTrans is ByRef, so the transaction begun here is written back to the caller's
                ' variable. It is committed or rolled back, and the variable set back to Nothing,
                ' before returning.
                DBTrans = Dbcon.BeginTransaction()
            End If
            ' DBTrans is never Nothing inside this loop, so DeleteItem runs in its joined mode and
            ' raises on a database failure; the comparison with Success also turns any other
            ' non-Success return into an exception, and both paths end in the Catch below.
            For Each sr As Integer In Serials
                If DeleteItem(sr, DBTrans) <> EnumDeleteSuppmove.Success Then Throw New Exception
            Next
            If Not UseOpenTrans Then
                ' Only the transaction this method began is committed here, and the ByRef variable
                ' is cleared so the caller does not keep a finished transaction.
                DBTrans.Commit()
                DBTrans = Nothing
                Dbcon.Close()

            End If
            suc = True
        Catch ex As Exception
            LogError(ex, " ::Suppmoves.DeleteSomeItems")
            suc = False
            ' When joined, the caller's transaction is left untouched and a new message-less
            ' exception is raised so that the caller rolls back; the lines after this run only for
            ' an owned transaction, which is rolled back, and False is returned.
            If UseOpenTrans Then Throw New Exception()
            ' DBTrans can still be Nothing here if opening the connection or beginning the
            ' transaction threw.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Dbcon.Dispose()
        End Try

        Return suc
    End Function

    ''' <summary>
    ''' Deletes every row matching the filters: it first selects the Serial of each match through
    ''' GetDataTable, then passes that list to the other overload. DBTrans goes to both calls, so
    ''' with a transaction the select and the deletes run inside it; without one the select runs on
    ''' its own connection and the deletes in a new transaction that the list overload begins and
    ''' ends.
    ''' </summary>
    Public Function DeleteSomeItems(Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim suc As Boolean = False
        ' Only the Serial column is requested, so the select reads "select Serial From [suppmoves]
        ' where Serial<>0 " followed by the filter text.
        Dim sc As List(Of EnumColumns) = New List(Of EnumColumns)
        sc.Add(EnumColumns.Serial)
        Dim sers As New List(Of Integer)
        Dim dsx As DataSet = GetDataTable(sc, Filters, , , , , , DBTrans)
        ' GetDataTable comes back with no tables when its query fails outside a transaction, which
        ' ends here with False; a query that matches nothing gives an empty table, an empty list
        ' and, from the other overload, True.
        If dsx.Tables.Count = 0 Then Return False
        For Each d As DataRow In dsx.Tables(0).Rows

            ' Each Serial is read from d0 by its column name.
            sers.Add(CInt(d(GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(sers, DBTrans) Then suc = True
        Return suc
    End Function

    ''' <summary>
    ''' Builds one select over Suppmoves from the enum lists and options, runs it and returns a
    ''' DataSet named "D" whose tables are renamed d0, d1 and so on. Without paging there is one
    ''' table holding the Cols columns; with paging d0 holds the page plus a RowNumber column and d1
    ''' a single RowsCount row. Filter text and its parameters come from Getfilters, while column
    ''' names, top counts and row bounds are written into the text.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim sqltxt As New StringBuilder()
        Dim PList As New List(Of SqlParameter)
        Dim paging As Boolean = False
        ' Paging needs both a RowNumber and its Enable flag; a disabled RowNumber behaves like
        ' Nothing.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then
                paging = True
            End If
        End If

        With sqltxt
            If paging Then
                ' Paging wraps the select in a common table expression named tbl so that the outer
                ' query can filter on the computed RowNumber. For example, Cols [Serial, Invoices]
                ' with no sort and rows 1 to 20 gives "with tbl as (select
                ' Serial,Invoices,Row_number() over ( order by serial) as 'RowNumber' From
                ' [suppmoves] where Serial<>0 )select  * from tbl where RowNumber between 1 and
                ' 20 order by RowNumber;" followed by the count query.
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Example: ResultsCount 5 gives "select  top 5 " before the column list. With
                ' paging, ResultsCount applies to the outer select instead.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            ' Each column is followed by a comma. Cols needs at least one member: the non-paged
            ' branch later removes one trailing character, and the paged fallback below reads
            ' Cols(0).
            For Each d As EnumColumns In Cols
                .Append(GetColumnName(d)).Append(",")
            Next
            If paging Then
                .Append("Row_number() over ( order by ")
                Dim sorted As Boolean = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' so the list fits inside over( ... ); for example a descending Invoices
                        ' sort becomes "[Invoices] desc", and RandomResults adds ",newid()".
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        ' Without sort columns RandomResults is not used in a paged query; the
                        ' numbering order falls back as described below.
                        sorted = False
                    End If
                Else
                    sorted = False
                End If
                ' With no sort columns the row numbering still needs an order. EnumColumns has a
                ' member named Serial, so this loop finds it and pages in serial order, unless a
                ' group by leaves serial out; then the first column gives the order.
                If Not sorted Then
                    Dim cn() As String = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To cn.Length - 1
                        If cn(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            sorted = True
                            Exit For
                        End If
                    Next
                    If Not sorted Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Without paging the last column's trailing comma is dropped; with paging it stays
                ' and separates the last column from Row_number().
                .Remove(.Length - 1, 1)
            End If
            ' Every query excludes rows with Serial 0, and since the where clause already holds
            ' this condition, each filter, the first included, needs an And_ or OR_ connector to
            ' join onto it.
            .Append(" From [suppmoves] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
            ' With a GroupBy, every entry in Cols has to be a grouped column, because Cols are
            ' written as plain column names with no aggregate; for example Cols [Supplier] with
            ' GroupBy [Supplier] returns each supplier once.
            If Not IsNothing(GroupBy) Then
                If GroupBy.Count > 0 Then
                    .Append(" Group by ")
                    For Each d As EnumColumns In GroupBy
                        .Append(GetColumnName(d)).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If Not paging Then
                ' With no sort columns and no RandomResults this appends nothing, and the rows
                ' come back in no guaranteed order.
                .Append(GetSortQuery(SortColumns, RandomResults))

            Else
                .Append(")select ")
                ' tblstr keeps the whole text so far, ending in ")select ", so the count statement
                ' can repeat the common table expression; a common table expression lasts for one
                ' statement only.
                Dim tblstr = .ToString
                ' Here the top limit applies after the page filter, so a page of rows 1 to 20 with
                ' ResultsCount 5 returns 5 rows.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)

                .Append(" * from tbl")
                If RowNumber.Enable Then
                    ' The bounds are inclusive and converted with CInt; the second page of 20 rows
                    ' is FromValue 21 and ToValue 40.
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' The count runs over all of tbl, so RowsCount is the number of matching rows
                ' before paging: with 95 matches and rows 21 to 40, d0 holds 20 rows and d1 holds
                ' RowsCount 95.
                .Append(";").Append(tblstr).Append(" count(*) as RowsCount from tbl")

                tblstr = Nothing
            End If
        End With
        Dim ds As New DataSet("D")
        Dim Dbcon As SqlConnection = Nothing


        ' Unlike the writing methods there is no UseOpenTrans flag; DBTrans itself decides the
        ' connection and whether the command is enlisted.
        If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection
        Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
            sqltxt = Nothing
            ' The parameters were created by Getfilters while the text was built, and their names
            ' match the placeholders in the text.
            If PList.Count > 0 Then
                For Each p As SqlParameter In PList
                    Dbcmd.Parameters.Add(p)
                Next
                PList.Clear()
            End If
            PList = Nothing


            If Not IsNothing(DBTrans) Then Dbcmd.Transaction = DBTrans
            Using resultAdapter As New SqlDataAdapter(Dbcmd)
                Try
                    ' Fill opens the connection when it is closed and closes it again afterwards,
                    ' which is why this method never opens the owned connection itself; a joined
                    ' connection is already open and stays so.
                    resultAdapter.Fill(ds)
                    For i As Integer = 0 To ds.Tables.Count - 1
                        ' Tables are renamed by position, so the first result set becomes d0 and
                        ' the count, when present, d1.
                        ds.Tables(i).TableName = "d" & i
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Suppmoves.GetDataTable")
                    ' Outside a transaction the error is swallowed and the DataSet comes back as
                    ' Fill left it, possibly with no tables; inside one it is raised with the full
                    ' exception text as the message.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString())
                End Try
            End Using
        End Using
        Return ds
    End Function

    ''' <summary>
    ''' Writes the pending changes of Tablex to Suppmoves in one transaction: Added rows are
    ''' inserted, Modified rows updated by PrimaryColumn, Deleted rows removed by their original
    ''' Serial, and Unchanged or Detached rows skipped. Only the listed Columns are written, read
    ''' from DataTable columns with the same names. Returns True when every row went through; with a
    ''' caller's transaction a failure is raised instead of returning False.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        ' Example: Columns [Supplier, Invoices] give "Insert Into Suppmoves
        ' ([Supplier],[Invoices]) values (@Supplier,@Invoices); set @newcode=@@identity".
        Dim InsertQuery = New Text.StringBuilder("Insert Into Suppmoves (")
        
        Dim ColumnsParams As New Text.StringBuilder()
        For Each d As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(d)).Append("]").Append(",")
            If ColumnsParams.Length <> 0 Then ColumnsParams.Append(",")
            ColumnsParams.Append("@").Append(GetColumnName(d))
        Next
        ' Drops the trailing comma after the last bracketed column; Columns needs at least one
        ' member.
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        InsertQuery.Append(") values (").Append(ColumnsParams.ToString).Append("); set @newcode=@@identity")
		ColumnsParams = Nothing
		
        Dim UpdateQuery = New Text.StringBuilder("Update Suppmoves set ")
        For Each d As EnumColumns In Columns

            UpdateQuery.Append(GetColumnName(d)).Append("=@").Append(GetColumnName(d)).Append(",")
        Next
        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)

        ' With the same Columns and PrimaryColumn Serial this gives "Update Suppmoves set
        ' Supplier=@Supplier,Invoices=@Invoices where Serial=@Serial"; these names are not
        ' bracketed, unlike those in the insert.
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))

        Dim Suc As Boolean = False
        Dim Dbcon As SqlConnection = Nothing
        Dim UseOpenTrans As Boolean = False

        If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection : UseOpenTrans = True
        Using DbCmd As New SqlCommand("", Dbcon)
            Try

                If Not UseOpenTrans Then
                    Dbcon.Open()
                    ' DBTrans is ByRef, so a transaction begun here is also seen by the caller
                    ' until it is committed or rolled back; then it is set back to Nothing.
                    DBTrans = Dbcon.BeginTransaction()
                End If

                ' DBTrans is set on both paths by now, so every statement below runs in one
                ' transaction.
                DbCmd.Transaction = DBTrans
                ' Rows are processed in table order, and RowState is read again before each
                ' statement.
                For Each dr As DataRow In Tablex.Rows
                    Select Case dr.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If dr.RowState = DataRowState.Added Then
                                DbCmd.CommandText = InsertQuery.ToString
                            Else
                                DbCmd.CommandText = UpdateQuery.ToString
                            End If
                            With DbCmd.Parameters()
                                ' The one command is reused for every row, so its parameters are
                                ' cleared and rebuilt each time; the insert and update texts were
                                ' built once before the loop.
                                .Clear()
                                For Each d As EnumColumns In Columns
                                    ' Each value is the row's current value of the same-named
                                    ' column, so Tablex needs a column for every member of
                                    ' Columns; AddWithValue infers the SQL type from that value.
                                    .AddWithValue("@" & GetColumnName(d), dr(GetColumnName(d)))
                                Next
                                If dr.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' For an update the key parameter is added after the column
                                    ' values; for an insert the output parameter takes its place.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), dr(GetColumnName(PrimaryColumn)))
                                End If
                            End With

                            DbCmd.ExecuteNonQuery()

                            If dr.RowState = DataRowState.Added Then
                                ' The new identity is stored in the row's Serial column whatever
                                ' PrimaryColumn is, so Tablex needs a Serial column. Nothing here
                                ' accepts the changes, so each row keeps its Added or Modified
                                ' state after the call.
                                dr(GetColumnName(EnumColumns.Serial)) = DbCmd.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' The current values of a Deleted row cannot be read, so its Serial
                            ' comes from its Original version, whatever PrimaryColumn is. DBTrans
                            ' is always set by this point, so DeleteItem throws on failure and the
                            ' whole table rolls back.
                            DeleteItem(CInt(dr(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not UseOpenTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Dbcon.Close()
                End If
                Suc = True
            Catch ex As Exception
                LogError(ex, " ::Suppmoves.UpdateDataTable")
                Suc = False
                ' The caller's transaction is not rolled back here; a new message-less exception
                ' tells the caller to do it. An owned transaction is rolled back, the variable
                ' cleared and the connection disposed, and False is returned.
                If UseOpenTrans Then
                    Throw New Exception()
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Dbcon.Dispose()
                End If
            End Try
        End Using
        Return Suc
    End Function

    ''' <summary>
    ''' Returns one suppmoveInfo per row of the first table from GetDataTable, called without a
    ''' transaction and without random order. Only the columns in Cols are copied and every other
    ''' field keeps its default, so Cols [Serial, Invoices] yields items whose Supplier is 0 and
    ''' Movetext "". A failed query gives Nothing rather than an empty list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria),Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of suppmoveInfo)
        Dim itemList As New List(Of suppmoveInfo)
        Try
            
            ' When GetDataTable fails it returns a DataSet with no tables, and Tables(0) then
            ' throws into the Catch below. With paging, the RowNumber column and the d1 count
            ' table are ignored.
            For Each dr As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows

				Dim item As New suppmoveInfo
                For Each d As EnumColumns In Cols
                    ' Each requested column is copied to the field of the same name, with a NULL
                    ' leaving the default in place.
                    Select Case d
                        Case EnumColumns.Serial
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Serial = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Movedate
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Movedate = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Supplier
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Supplier = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Document
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Document = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Safemove
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Safemove = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Movetext
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Movetext = CStr(dr(GetColumnName(d)))

                        Case EnumColumns.Invoices
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Invoices = CDec(dr(GetColumnName(d)))

                        Case EnumColumns.Payments
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Payments = CDec(dr(GetColumnName(d)))

                        Case EnumColumns.Returned
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Returned = CDec(dr(GetColumnName(d)))

                        Case EnumColumns.Discount
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Discount = CDec(dr(GetColumnName(d)))

                        Case EnumColumns.Movecode
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Movecode = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Guard
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Guard = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Bankmove
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Bankmove = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Sourcedoc
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Sourcedoc = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Recno
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Recno = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Adjustment
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Adjustment = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Servernow
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Servernow = CDate(dr(GetColumnName(d)))

                        Case EnumColumns.Groupkey
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Groupkey = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Coin
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Coin = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Coinrate
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Coinrate = CDec(dr(GetColumnName(d)))

                        Case EnumColumns.Cc
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Cc = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Activity
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Activity = CInt(dr(GetColumnName(d)))

                        Case EnumColumns.Scode
                            If Not IsDBNull(dr(GetColumnName(d))) Then item.Scode = CInt(dr(GetColumnName(d)))

                    End Select
                Next

                itemList.Add(item)
            Next
        Catch ex As Exception
            LogError(ex, " :: Suppmoves.GetListDataObj")
            ' The list built so far is discarded, so callers see either all rows or Nothing.
            itemList = Nothing
        End Try

        Return itemList
    End Function

    ''' <summary>
    ''' Packs the arguments into a new suppmoveInfo, Servernow included, without touching the
    ''' database or the cached row.
    ''' </summary>
    Public Function GetObject(ByVal Serial as Integer,ByVal Movedate as Integer,ByVal Supplier as Integer,ByVal Document as Integer,ByVal Safemove as Integer,ByVal Movetext as String,ByVal Invoices as Decimal,ByVal Payments as Decimal,ByVal Returned as Decimal,ByVal Discount as Decimal,ByVal Movecode as Integer,ByVal Guard as Integer,ByVal Bankmove as Integer,ByVal Sourcedoc as Integer,ByVal Recno as Integer,ByVal Adjustment as Integer,ByVal Servernow as Date,ByVal Groupkey as Integer,ByVal Coin as Integer,ByVal Coinrate as Decimal,ByVal Cc as Integer,ByVal Activity as Integer,ByVal Scode as Integer) As suppmoveInfo
        Dim item As New suppmoveInfo
		
		With item
		.Serial = Serial
        .Movedate = Movedate
        .Supplier = Supplier
        .Document = Document
        .Safemove = Safemove
        .Movetext = Movetext
        .Invoices = Invoices
        .Payments = Payments
        .Returned = Returned
        .Discount = Discount
        .Movecode = Movecode
        .Guard = Guard
        .Bankmove = Bankmove
        .Sourcedoc = Sourcedoc
        .Recno = Recno
        .Adjustment = Adjustment
        .Servernow = Servernow
        .Groupkey = Groupkey
        .Coin = Coin
        .Coinrate = Coinrate
        .Cc = Cc
        .Activity = Activity
        .Scode = Scode

        End With
        Return item
    End Function

    ''' <summary>
    ''' The default property, so an instance indexed by a serial reads or writes Movedate. The
    ''' getter returns the cached value when the cache holds this Serial, and loads Serial
    ''' otherwise. The setter writes this one column of the row with that Serial and, optionally,
    ''' updates the cache.
    ''' </summary>
    Default Public Property Movedate(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            End If
            ' LoadItem is called with True, so a miss replaces the cache; reads that alternate
            ' between two serials therefore go to the database every time.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movedate
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Movedate)

                ' For Serial 42 the text reads "Update Suppmoves set [Movedate]=@Movedate where
                ' Serial=42": the Integer Serial is written into the text, while the new value
                ' travels as the @Movedate parameter.
                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                ' Unlike the ByRef parameter of the other methods, DBTrans is ByVal here; the
                ' one-line If again sets UseOpenTrans only in its Else branch.
                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        ' The number of affected rows is not checked, so setting a column for a
                        ' Serial with no row changes nothing in the database and raises no error.
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is raised so the caller can
                        ' roll back. Otherwise it is logged and raised the same way.
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Movedate")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            ' This runs only when the database step worked or was skipped, so the cache never
            ' takes a value that the write failed to store.
            If UpdateInternalObj Then
                ' Only a cache holding this Serial takes the value; otherwise the next getter
                ' loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movedate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same pattern as Movedate, on the Supplier column. The getter reads the cache only for the
    ''' Serial it holds.
    ''' </summary>
    Public Property Supplier(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Supplier
            End If
            ' A load here evicts whatever row the cache held; a failed load leaves the cache as
            ' Nothing, so the next read of any column loads again.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Supplier
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Supplier)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' Outside a transaction the error is logged under the Supplier tag and
                            ' raised with the original as inner exception, so the cache update
                            ' below is skipped.
                            LogError(ex, " ::Suppmoves.Supplier")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Supplier = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Reads and writes the Document column of one row, keyed by Serial, in the same way as
    ''' Movedate; the getter costs a database round trip only when the cache does not hold this
    ''' Serial.
    ''' </summary>
    Public Property Document(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Document
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Document
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Document)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        ' Without a transaction the statement runs by itself on a connection
                        ' opened just for it, and takes effect before the cache changes.
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Document")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Document = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same flow as Movedate for the Safemove column. Passing UpdateDB False skips the database
    ''' entirely, so the setter then only changes the cached row, and only when that row has this
    ''' Serial.
    ''' </summary>
    Public Property Safemove(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Safemove
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Safemove
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Safemove)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Safemove")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Safemove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' String counterpart of the Movedate pattern. The getter returns "" rather than Nothing for a
    ''' row whose Movetext is NULL, because LoadItem leaves the field at its initial value.
    ''' </summary>
    Public Property Movetext(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movetext
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movetext
        End Get
        Set(value As String)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Movetext)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        ' AddWithValue infers nvarchar from a String value, so text such as
                        ' "returned goods" is sent as Unicode text.
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Movetext")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movetext = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern; the getter gives 0 for a row whose Invoices is
    ''' NULL.
    ''' </summary>
    Public Property Invoices(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Invoices
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Invoices
        End Get
        Set(value As Decimal)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Invoices)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        ' A Decimal value such as 1250.75 is sent as a decimal parameter.
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Invoices")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Invoices = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern for Payments.
    ''' </summary>
    Public Property Payments(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Payments
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Payments
        End Get
        Set(value As Decimal)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Payments)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Payments")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            ' With UpdateInternalObj False the cached row is left as it was: after setting
            ' Payments of cached Serial 42 to 300 that way, the getter still returns the old
            ' cached amount until another load replaces the cache.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Payments = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern for Returned.
    ''' </summary>
    Public Property Returned(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Returned
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Returned
        End Get
        Set(value As Decimal)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Returned)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            ' The statement joins the caller's transaction, and the cache below
                            ' takes the value as soon as the statement succeeds, before the caller
                            ' commits; a later rollback does not restore the cached Returned.
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Returned")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Returned = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern for Discount.
    ''' </summary>
    Public Property Discount(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Discount
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Discount
        End Get
        Set(value As Decimal)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Discount)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The error is logged and rethrown wrapped, keeping the original as
                            ' InnerException; the Set ends there, so the cache keeps the old
                            ' Discount.
                            LogError(ex, " ::Suppmoves.Discount")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Discount = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Movecode.
    ''' </summary>
    Public Property Movecode(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movecode
            End If
            ' Reading Movecode for Serial 7 while the cache holds Serial 5 loads Serial 7, and
            ' from then on reads of Serial 5 load again.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Movecode
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Movecode)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Movecode")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Movecode = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Guard.
    ''' </summary>
    Public Property Guard(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Guard
            End If
            ' Serial 0 is also looked up in the database; when no row has it, the loaded item has
            ' Serial 0, matches the request and is served from the cache on later reads.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Guard
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Guard)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Guard")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Guard = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Bankmove.
    ''' </summary>
    Public Property Bankmove(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bankmove
            End If
            ' Like the other integer columns, Bankmove reads as 0 both for a NULL value and for a
            ' stored 0, so the getter cannot tell them apart.
            Return CheckLoaded(LoadItem(Serial, True), Serial).Bankmove
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Bankmove)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Bankmove")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Bankmove = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Sourcedoc.
    ''' </summary>
    Public Property Sourcedoc(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sourcedoc
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Sourcedoc
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Sourcedoc)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                ' When DBTrans is given, its connection must already be open, since this setter
                ' opens only connections it creates.
                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Sourcedoc")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Sourcedoc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Recno.
    ''' </summary>
    Public Property Recno(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Recno
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Recno
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Recno)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            ' The tag passed to LogError names the column, so a failed write of
                            ' Recno is logged as Suppmoves.Recno.
                            LogError(ex, " ::Suppmoves.Recno")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Recno = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Adjustment.
    ''' </summary>
    Public Property Adjustment(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Adjustment
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Adjustment
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                ' The bracketed column and the parameter both take this name, giving
                ' "[Adjustment]=@Adjustment".
                StrColumnName = GetColumnName(EnumColumns.Adjustment)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Adjustment")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Adjustment = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Date column with the Movedate pattern. SaveData does not write Servernow, so this setter and
    ''' UpdateDataTable with Servernow in Columns are the ways this class changes it.
    ''' </summary>
    Public Property Servernow(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Servernow
        End Get
        Set(value As Date)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Servernow)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        ' A Date value is sent as a datetime parameter.
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Servernow")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Servernow = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Groupkey.
    ''' </summary>
    Public Property Groupkey(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Groupkey
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Groupkey
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Groupkey)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Groupkey")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Groupkey = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Coin.
    ''' </summary>
    Public Property Coin(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Coin
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Coin)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Coin")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coin = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Decimal column with the Movedate pattern for Coinrate; a NULL in the database reads as 0.
    ''' </summary>
    Public Property Coinrate(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Coinrate
        End Get
        Set(value As Decimal)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Coinrate)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Coinrate")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Coinrate = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Same getter and setter flow as Movedate, for the Cc column.
    ''' </summary>
    Public Property Cc(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Cc
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Cc
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Cc)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Cc")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Cc = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Activity.
    ''' </summary>
    Public Property Activity(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Activity
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Activity
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Activity)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Activity")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Activity = value
            End If
        End Set
    End Property

    ''' <summary>
    ''' Integer column with the Movedate pattern for Scode.
    ''' </summary>
    Public Property Scode(ByVal Serial as Integer,Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial, True), Serial).Scode
        End Get
        Set(value As Integer)
            If UpdateDB Then
                Dim StrColumnName As String

                Dim Dbcon As SqlConnection = Nothing
                Dim UseOpenTrans As Boolean = False

                Dim sqltxt = New Text.StringBuilder("Update Suppmoves set ")
                StrColumnName = GetColumnName(EnumColumns.Scode)

                sqltxt.Append("[").Append(StrColumnName).Append("]=@").Append(StrColumnName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                If IsNothing(DBTrans) Then Dbcon = New SqlConnection(ConStr) Else Dbcon = DBTrans.Connection: UseOpenTrans = True
                Using Dbcmd As New SqlCommand(sqltxt.ToString, Dbcon)
                    sqltxt = Nothing
                    With Dbcmd.Parameters()
                        .AddWithValue("@" & StrColumnName, value)
                    End With
                    Try
                        If UseOpenTrans Then
                            Dbcmd.Transaction = DBTrans
                        Else
                            Dbcon.Open()
                        End If
                        Dbcmd.ExecuteNonQuery()
						If Not UseOpenTrans Then
                        Dbcon.Close()
						End If
                    Catch ex As Exception
                        If UseOpenTrans Then
                            Throw New Exception(ex.Message, ex)
                        Else
                            LogError(ex, " ::Suppmoves.Scode")
                            Throw New Exception(ex.Message, ex)
                        End If

                    Finally
                        If Not UseOpenTrans Then Dbcon.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Scode = value
            End If
        End Set
    End Property

#Region "Other Function"
    ''' <summary>
    ''' Maps each EnumColumns member to the SQL column name used in every statement of this class;
    ''' each name is spelled exactly like its member, so GetColumnName(EnumColumns.Coinrate) gives
    ''' "Coinrate".
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
			Case EnumColumns.Serial
                Return "Serial"

            Case EnumColumns.Movedate
                Return "Movedate"

            Case EnumColumns.Supplier
                Return "Supplier"

            Case EnumColumns.Document
                Return "Document"

            Case EnumColumns.Safemove
                Return "Safemove"

            Case EnumColumns.Movetext
                Return "Movetext"

            Case EnumColumns.Invoices
                Return "Invoices"

            Case EnumColumns.Payments
                Return "Payments"

            Case EnumColumns.Returned
                Return "Returned"

            Case EnumColumns.Discount
                Return "Discount"

            Case EnumColumns.Movecode
                Return "Movecode"

            Case EnumColumns.Guard
                Return "Guard"

            Case EnumColumns.Bankmove
                Return "Bankmove"

            Case EnumColumns.Sourcedoc
                Return "Sourcedoc"

            Case EnumColumns.Recno
                Return "Recno"

            Case EnumColumns.Adjustment
                Return "Adjustment"

            Case EnumColumns.Servernow
                Return "Servernow"

            Case EnumColumns.Groupkey
                Return "Groupkey"

            Case EnumColumns.Coin
                Return "Coin"

            Case EnumColumns.Coinrate
                Return "Coinrate"

            Case EnumColumns.Cc
                Return "Cc"

            Case EnumColumns.Activity
                Return "Activity"

            Case EnumColumns.Scode
                Return "Scode"

			' NoColumnName gives an empty string; in a parameter name built by Getfilters that
			' leaves only the number, for example "@0".
			Case EnumColumns.NoColumnName
				Return ""
				
			Case Else
				' Any other value, such as a number outside the enum, comes back as its ToString
				' text, so 99 gives "99".
				Return Col.ToString()
        End Select

    End Function

	''' <summary>
	''' Builds the order by clause for the sort list, with newid() for random order. Examples:
	''' [Invoices desc, Serial] gives " order by [Invoices] desc,[Serial]"; no sort with
	''' RandomResults gives " order by newid() "; Nothing or an empty list without RandomResults
	''' gives "".
	''' </summary>
	Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim sqltxt As New Text.StringBuilder

        With sqltxt
            
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each sColumn As SortColumn In SortCols
                        .Append("[").Append(GetColumnName(sColumn.Column)).Append("]").Append(IIf(sColumn.IsDesc, " desc", "")).Append(",")

                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If
            If RandomResults Then
                ' newid() makes a new random GUID per row, so after sort columns it only breaks
                ' ties at random, and alone it shuffles the rows.
                If sqltxt.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If

        End With

        Return sqltxt.ToString
    End Function

    ''' <summary>
    ''' Turns each Criteria into SQL text in this order: connector, open bracket, column, operation,
    ''' value, close bracket. Txt, range and other values go into PList as parameters, while Int
    ''' and list values are written into the text.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sqltxt As New Text.StringBuilder
        If Not IsNothing(Filters) Then
            With sqltxt
                Dim fg As Boolean = True
                ' Nothing is inserted between criteria, so connectors, brackets and operations
                ' together must form valid SQL; for example Criteria(Supplier, Int, 7, op) with
                ' And_ appends " and Supplier", then the GetOperation text, then "7".
                For Each dt As Criteria In Filters
                    fg = True
                    ' A range criterion whose RangeInfo is disabled is dropped whole, connector
                    ' and brackets included, so a bracket placed on such a criterion is dropped
                    ' with it.
                    If dt.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(dt.KeyValue) Then
                            fg = CType(dt.KeyValue, RangeInfo).Enable

                        End If
                    End If
                    If fg Then
                        Select Case dt.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            ' Empty_ writes no connector at all.
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case dt.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")

                        End Select

                        Select Case dt.Operation
                            Case EnumOperation.Contains
                                ' For Contains the operation text comes first and wraps the column
                                ' and value: GetOperation's text, "(", the column, ", ", the value
                                ' and ")".
                                .Append(GetOperation(dt.Operation)).Append("(")
                        End Select

                        Select Case dt.ColName
                            ' NoColumnName writes no column, so a criterion can carry just a
                            ' connector, a bracket or a value.
                            Case EnumColumns.NoColumnName

                            Case Else
                                .Append(GetColumnName(dt.ColName))
                        End Select

                        Select Case dt.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(dt.Operation))
                        End Select


                        Select Case dt.DataType
                            Case EnumDataType.Txt
                                Select Case dt.Operation
                                    Case EnumOperation.Contains
                                        ' The parameter is named after the column and numbered by
                                        ' its place in PList, so a column can carry several Txt
                                        ' criteria in one query.
                                        PList.Add(New SqlParameter("@" & GetColumnName(dt.ColName) & PList.Count, GetSearchQuery(dt.KeyValue.ToString, dt.ContainsType)))

                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(dt.ColName) & PList.Count, dt.KeyValue.ToString))

                                End Select

                                ' The placeholder repeats the name just given to the parameter:
                                ' with two earlier parameters a Txt filter on Movetext becomes
                                ' "@Movetext2".
                                .Append("@").Append(GetColumnName(dt.ColName)).Append(PList.Count - 1)

                            Case EnumDataType.ListOfInteger
                                ' The integer list is turned into text by GetSerialsStrFromList
                                ' and written straight into the SQL.
                                .Append(GetSerialsStrFromList(CType(dt.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' An Int value is written into the text as digits after CInt, for
                                ' example 7.
                                .Append(CInt(dt.KeyValue))
                            Case EnumDataType.RangeValues
                                If fg Then
                                    Dim ri As RangeInfo = CType(dt.KeyValue, RangeInfo)
                                    ' The range is written as two parameters, "@From And @To",
                                    ' ready to follow an operation such as between.
                                    PList.Add(New SqlParameter("@" & GetColumnName(dt.ColName) & PList.Count, ri.FromValue))
                                    PList.Add(New SqlParameter("@" & GetColumnName(dt.ColName) & PList.Count, ri.ToValue))
                                    ' With PList empty, a Movedate range becomes "@Movedate0 And
                                    ' @Movedate1".
                                    sqltxt.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    ri = Nothing
                                End If
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type is sent as a parameter.
                                PList.Add(New SqlParameter("@" & GetColumnName(dt.ColName) & PList.Count, dt.KeyValue))
                                .Append("@").Append(GetColumnName(dt.ColName)).Append(PList.Count - 1)

                        End Select

                        Select Case dt.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        ' The close bracket comes after the value and, for Contains, after its own
                        ' closing parenthesis.
                        Select Case dt.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")

                        End Select

                    End If

                Next
            End With
        End If
        Return sqltxt.ToString
    End Function

    ''' <summary>
    ''' Rewrites space-separated words into a search expression: outside double quotes the words are
    ''' joined with " And " or " Or " as ContainsType says, and inside a quoted phrase with " near
    ''' ". Example with And_: red "big box" car gives red And "big near box" And car. Empty_ adds no
    ''' joiner between unquoted words.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim sb As New Text.StringBuilder
        ' Runs of spaces make no empty tokens, so "a  b" has two tokens; other whitespace such as
        ' tabs stays inside a token.
        Dim ss() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim Quta As Boolean = False

        With sb

            While i < ss.Length
                If i <> 0 Then

                    If Quta Then
                        ' Inside quotes a token that is only a double quote gets no near on either
                        ' side, so " big box " written with spaced quotes still gives "big near
                        ' box".
                        If Not (ss(i - 1) = """") And Not (ss(i) = """") Then .Append(" near ")
                    Else
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If

                End If
                ' A token with an odd number of double quotes toggles between quoted and unquoted
                ' mode. The opening and closing tokens themselves are still appended unchanged.
                If (ss(i).Length - ss(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If Quta Then Quta = False Else Quta = True
                End If

                ' The token is appended as typed, quotes included, so a quoted phrase keeps its
                ' quote marks in the output.
                sb.Append(ss(i))
                i += 1
            End While

        End With
        Return sb.ToString
    End Function

    ''' <summary>
    ''' Removes listed short words, single letters and single digits, matched as whole words in any
    ''' letter case, replacing each with a space, then collapses runs of whitespace and trims.
    ''' Example: "The red box" becomes "red box".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        Const removeStr As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim s1 As String = System.Text.RegularExpressions.Regex.Replace(s, removeStr, " ", Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' The first pass can leave doubled spaces and spaces at the ends, which this pass reduces
        ' to single spaces and trims away.
        Return System.Text.RegularExpressions.Regex.Replace(s1, "\s+", " ").Trim()
    End Function

    ''' <summary>
    ''' Drops the cached row on the first call; later calls only set the flag again, and disposing
    ''' is not read. The only state this class declares is the cached row and this flag.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not disposedValue Then
            DataObj = Nothing
        End If
        disposedValue = True
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        ' Suppresses finalization for this instance; this class declares no finalizer of its own.
        GC.SuppressFinalize(Me)
    End Sub


#End Region

#Region "Helping  Class And Enum For Suppmoves"
    ''' <summary>
    ''' Plain holder for one Suppmoves row, one public field per column with the same name;
    ''' LoadItem, GetListDataObj and GetObject fill it, and the cached row is one of these.
    ''' </summary>
    Public Class suppmoveInfo
        Public Serial as Integer
        Public Movedate as Integer
        Public Supplier as Integer
        Public Document as Integer
        Public Safemove as Integer
        ''' <summary>
        ''' Starts as "" so a NULL Movetext from the database, or one left out of Cols, reads as
        ''' empty text rather than Nothing.
        ''' </summary>
        Public Movetext As String = ""
        Public Invoices as Decimal
        Public Payments as Decimal
        Public Returned as Decimal
        Public Discount as Decimal
        Public Movecode as Integer
        Public Guard as Integer
        Public Bankmove as Integer
        Public Sourcedoc as Integer
        Public Recno as Integer
        Public Adjustment as Integer
        Public Servernow as Date
        Public Groupkey as Integer
        Public Coin as Integer
        Public Coinrate as Decimal
        Public Cc as Integer
        Public Activity as Integer
        Public Scode as Integer

    End Class

    ''' <summary>
    ''' One filter term for GetDataTable, turned into SQL by Getfilters.
    ''' </summary>
    Public Class Criteria
        ''' <summary>
        ''' Nothing gives each enum field its zero member; for ColName that is Serial, the first
        ''' member of EnumColumns.
        ''' </summary>
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' Starts as a plain Object instance rather than Nothing; Getfilters reads it as text, an
        ''' integer, a RangeInfo, an integer list or a raw parameter value according to DataType.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        ''' <summary>
        ''' Has no initialiser, so the parameterless constructor leaves it at its zero member, while
        ''' the other constructor sets it.
        ''' </summary>
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()

        End Sub
        ''' <summary>
        ''' Connector, bracket position and search joiner default to And_, NoBrackets and And_, so
        ''' Criteria(EnumColumns.Supplier, EnumDataType.Int, 7, op) writes " and Supplier" followed
        ''' by the operation text and 7.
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
    ''' One entry of a sort list; GetSortQuery writes it as the bracketed column name plus " desc"
    ''' when IsDesc is True. Column defaults to Serial, the first enum member.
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
    ''' GetColumnName maps each member to its column name. Serial is the first member, so it is the
    ''' value of Nothing and of any enum field left unset.
    ''' </summary>
    Public Enum EnumColumns
		
        Serial 
        Movedate 
        Supplier 
        Document 
        Safemove 
        Movetext 
        Invoices 
        Payments 
        Returned 
        Discount 
        Movecode 
        Guard 
        Bankmove 
        Sourcedoc 
        Recno 
        Adjustment 
        Servernow 
        Groupkey 
        Coin 
        Coinrate 
        Cc 
        Activity
        Scode
        
        ''' <summary>
        ''' Stands for no column; GetColumnName turns it into an empty string and Getfilters then
        ''' writes no column.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' Error_ is the first member, so it is also the value of Nothing, which DeleteItem uses as its
    ''' starting result.
    ''' </summary>
    Public Enum EnumDeleteSuppmove
        Error_
        Success
    End Enum
#End Region

End Class
