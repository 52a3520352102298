' Reads and writes rows of the Banks table through SqlClient, either one row at a time, in
' filtered, sorted or paged sets, or as a DataTable whose added, modified and deleted rows are
' pushed back in one go. The indexed column properties share DataObj, a one-row cache that
' LoadItem fills and the setters patch, so repeated reads of the same serial skip the database.
' Write methods take an optional SqlTransaction. With one, they run on its connection and leave
' opening, committing and closing to the caller. Without one, they open and dispose their own
' connection, and the batch deletes and UpdateDataTable also begin and commit or roll back their
' own transaction. The partial class adds a check that counts a bank's related moves and checks
' before it is deleted.
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexDAO

''' <summary>
''' One instance caches a single bankInfo, so property reads for different serials on the same
''' instance keep replacing each other's cached row. Between calls no connection is held; every
''' method opens, borrows or disposes a connection within the call itself.
''' </summary>
Public Class Banks_DAO
    Inherits SoftexDAO
    Implements IDisposable
    ''' <summary>
    ''' DeleteItem returns Success once the DELETE runs without an exception, even if no row matched
    ''' the serial. It returns Error_ only for a failure outside a caller's transaction; inside one,
    ''' the failure is thrown instead.
    ''' </summary>
    Public Enum EnumDeleteBank
        Error_
        Success
    End Enum
    ''' <summary>
    ''' Cache for the column property getters and setters. LoadItem fills it, the setters update it
    ''' for the Serial it holds, and Dispose clears it. The getters use it only for that Serial.
    ''' </summary>
    Private DataObj As bankInfo = Nothing

    ''' <summary>
    ''' Both values go to the base constructor. No connection is opened here; every method builds or
    ''' borrows its own.
    ''' </summary>
    Public Sub New(ByVal ConStr_ As String, ByVal DBName_ As String)
        MyBase.New(ConStr_, DBName_)
    End Sub

#Region "class fields"
    ''' <summary>
    ''' Holds one Banks row. String fields start as empty strings and integers as 0, so a NULL
    ''' column read by LoadItem or GetListDataObj leaves that default rather than Nothing.
    ''' </summary>
    Public Class bankInfo
        Public Name As String = ""
        ''' <summary>
        ''' 0 has two meanings here: to SaveData it means a new row to insert, and in a LoadItem
        ''' result it means no row matched the requested serial.
        ''' </summary>
        Public Serial As Integer
        Public Remarks As String = ""
        Public Accno As String = ""
        Public Phone As String = ""
        Public Fax As String = ""
        Public Swiftdata As String = ""
        Public Person As String = ""
        Public Status As Integer
        Public Branch As Integer
        Public Code As Integer
    End Class
#End Region

    ''' <summary>
    ''' Items that the table has it's columns
    ''' </summary>
    ''' <remarks></remarks>
    Public Enum EnumColumns
        Name
        Serial
        Remarks
        Accno
        Phone
        Fax
        Swiftdata
        Person
        Status
        Branch
        Code
        ''' <summary>
        ''' GetColumnName maps NoColumnName to an empty string, and Getfilters writes no column text
        ''' for it, so a criterion can carry just an operation and a value.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' One condition for Getfilters. ConditionType is the connector written before it, Position
    ''' adds an opening or closing bracket, and ContainsType joins the words of a Contains search.
    ''' Fields assigned Nothing get their enum's zero value.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns = Nothing
        Public DataType As EnumDataType = Nothing
        ''' <summary>
        ''' Must match DataType. Getfilters casts it to RangeInfo for RangeValues, to List(Of
        ''' Integer) for ListOfInteger and with CInt for Int, so a mismatch throws while the query
        ''' text is being built.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation = Nothing
        Public ConditionType As EnumCondition_And_Or = Nothing
        Public Position As EnumConditionPosition = Nothing
        Public ContainsType As EnumCondition_And_Or

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The defaults give a plain AND condition without brackets, whose Contains words, if any,
        ''' are joined with And.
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
    ''' One ORDER BY entry for GetSortQuery. IsDesc appends " desc"; otherwise the column is written
    ''' bare and sorts ascending.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns = Nothing
        Public IsDesc As Boolean = False

        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

#Region "Get Item by Index"
    ''' <summary>
    ''' Gets an info class (bankInfo) filled with record data
    ''' </summary>
    ''' <param name="Serial">Identity of record</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As bankInfo
        ' A serial with no matching row returns this object untouched, with Serial 0 and empty
        ' fields, not Nothing. Only an exception turns the result into Nothing.
        Dim RetObj As New bankInfo

        Using Cn As New SqlConnection(ConStr)
            ' Only the serial is a parameter; the table and column names are fixed text.
            Using sqlCmd As New SqlCommand("select * from [" & "Banks" & "] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Cn)
                sqlCmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Cn.Open()
                    Dim myDR As SqlDataReader = sqlCmd.ExecuteReader
                    If myDR.Read() Then

                        ' Serial is copied from the argument, not the reader. Every other column
                        ' is copied only when it isn't DBNull. The assignments convert implicitly,
                        ' so a value that doesn't fit its field throws and ends in the Catch
                        ' below.
                        RetObj.Serial = Serial
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Name)))) Then RetObj.Name = myDR.Item(GetColumnName(EnumColumns.Name))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Remarks)))) Then RetObj.Remarks = myDR.Item(GetColumnName(EnumColumns.Remarks))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Accno)))) Then RetObj.Accno = myDR.Item(GetColumnName(EnumColumns.Accno))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Phone)))) Then RetObj.Phone = myDR.Item(GetColumnName(EnumColumns.Phone))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Fax)))) Then RetObj.Fax = myDR.Item(GetColumnName(EnumColumns.Fax))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Swiftdata)))) Then RetObj.Swiftdata = myDR.Item(GetColumnName(EnumColumns.Swiftdata))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Person)))) Then RetObj.Person = myDR.Item(GetColumnName(EnumColumns.Person))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Status)))) Then RetObj.Status = myDR.Item(GetColumnName(EnumColumns.Status))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Branch)))) Then RetObj.Branch = myDR.Item(GetColumnName(EnumColumns.Branch))
                        If Not (IsDBNull(myDR.Item(GetColumnName(EnumColumns.Code)))) Then RetObj.Code = myDR.Item(GetColumnName(EnumColumns.Code))
                    End If

                    ' The reader isn't in a Using block, so it is closed here on success. On an
                    ' exception the enclosing Using blocks still dispose the command and the
                    ' connection.
                    myDR.Close()
                    myDR = Nothing
                    Cn.Close()


                Catch ex As Exception
                    LogError(ex, " :: " & "Banks" & ".LoadItem")

                    RetObj = Nothing
                End Try
            End Using 'sqlCmd
        End Using 'Cn   
        ' The cache is replaced by whatever was loaded, even Nothing or an empty result, so a
        ' failed load also drops the previously cached row. An unmatched serial caches an object
        ' with Serial 0, so later getters for that serial miss the cache and query again.
        If UpdateInternalObj Then DataObj = RetObj
        Return RetObj
    End Function
#End Region

#Region "Insert & Update Row"
    ''' <summary>
    ''' Insert new Item or update Item if it's already exist,
    ''' </summary>
    ''' <param name="Serial">If Id equals 0 , New Item will be inserted</param>
    ''' <returns>Class no.1 contains new item fields
    ''' Class no.2 indicates save result </returns>
    ''' <remarks></remarks>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Remarks As String, ByVal Accno As String, ByVal Phone As String, ByVal Fax As String, ByVal Swiftdata As String, ByVal Person As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Code As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        ' Finish is called exactly once on each path: with the serial and Success, with 0 and
        ' SavedBefore, or with 0 and Error_.
        Dim RetObj As New SaveResult

        Dim Cn As SqlConnection = Nothing
        Dim IsPartOfTransaction As Boolean = False
        ' With a caller's transaction the command runs on that transaction's connection, which the
        ' caller keeps open; this method then neither opens, closes nor disposes it.
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            IsPartOfTransaction = True
        End If


        Dim SqlText As New StringBuilder
        ' Serial 0 selects the INSERT; any other value updates the row with that serial. The
        ' INSERT batch ends by setting @newcode from @@identity, so the new key comes back through
        ' the output parameter added below.
        If Serial = 0 Then

            SqlText.Append("Insert Into ").Append("Banks").Append(" ([").Append(GetColumnName(EnumColumns.Name)).Append("],[").Append(GetColumnName(EnumColumns.Remarks)).Append("],[").Append(GetColumnName(EnumColumns.Accno)).Append("],[").Append(GetColumnName(EnumColumns.Phone)).Append("],[").Append(GetColumnName(EnumColumns.Fax)).Append("],[").Append(GetColumnName(EnumColumns.Swiftdata)).Append("],[").Append(GetColumnName(EnumColumns.Person)).Append("],[").Append(GetColumnName(EnumColumns.Status)).Append("],[").Append(GetColumnName(EnumColumns.Branch)).Append("],[").Append(GetColumnName(EnumColumns.Code)).Append("]) Values (@Name,@Remarks,@Accno,@Phone,@Fax,@Swiftdata,@Person,@Status,@Branch,@Code) set @newcode=@@identity")
        Else
            ' All ten data columns are written, so every argument replaces the stored value,
            ' including empty strings and zeros. Callers changing one field must pass the others'
            ' current values, for example from LoadItem.
            SqlText.Append("UPDATE ").Append("Banks").Append(" SET ").Append("[").Append(GetColumnName(EnumColumns.Name)).Append("]= @Name,").Append("[").Append(GetColumnName(EnumColumns.Remarks)).Append("]= @Remarks,").Append("[").Append(GetColumnName(EnumColumns.Accno)).Append("]= @Accno,").Append("[").Append(GetColumnName(EnumColumns.Phone)).Append("]= @Phone,").Append("[").Append(GetColumnName(EnumColumns.Fax)).Append("]= @Fax,").Append("[").Append(GetColumnName(EnumColumns.Swiftdata)).Append("]= @Swiftdata,").Append("[").Append(GetColumnName(EnumColumns.Person)).Append("]= @Person,").Append("[").Append(GetColumnName(EnumColumns.Status)).Append("]= @Status,").Append("[").Append(GetColumnName(EnumColumns.Branch)).Append("]= @Branch,").Append("[").Append(GetColumnName(EnumColumns.Code)).Append("]= @Code").Append(" where Serial=@Serial")
        End If


        Using sqlCmd As New SqlCommand(SqlText.ToString, Cn)
            SqlText = Nothing 'Clear StringBuilder
            sqlCmd.CommandType = CommandType.Text
            With sqlCmd.Parameters
                ' Each parameter is named "@" plus its column name, matching the placeholders in
                ' both statements. @Serial goes unused by the INSERT and @newcode by the UPDATE;
                ' unused parameters don't stop either statement from running.
                .AddWithValue("@" + GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" + GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" + GetColumnName(EnumColumns.Remarks), Remarks)
                .AddWithValue("@" + GetColumnName(EnumColumns.Accno), Accno)
                .AddWithValue("@" + GetColumnName(EnumColumns.Phone), Phone)
                .AddWithValue("@" + GetColumnName(EnumColumns.Fax), Fax)
                .AddWithValue("@" + GetColumnName(EnumColumns.Swiftdata), Swiftdata)
                .AddWithValue("@" + GetColumnName(EnumColumns.Person), Person)
                .AddWithValue("@" + GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" + GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" + GetColumnName(EnumColumns.Code), Code)

                ' Declared as Int with output direction, so after ExecuteNonQuery its Value holds
                ' the identity the INSERT batch assigned.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With 'sqlCmd.Parameters

            If IsPartOfTransaction Then sqlCmd.Transaction = DBTrans
            Try
                If Not IsPartOfTransaction Then Cn.Open()
                sqlCmd.ExecuteNonQuery()
                ' Only an insert reads the output. If the database assigns identity 42, Finish
                ' receives 42; an update returns the serial that was passed in.
                If Serial = 0 Then Serial = CInt(sqlCmd.Parameters("@newcode").Value)
                If Not IsPartOfTransaction Then Cn.Close()
                RetObj.Finish(Serial, Result.Success, "")

            Catch ex As SqlException
                LogError(ex, " ::Banks.SaveData")
                ' SqlException number 2601 is reported as SavedBefore and any other SQL error as
                ' Error_, both with serial 0. Failures are logged and returned, not thrown, even
                ' inside a transaction, so a caller holding one must check the result itself
                ' before committing.
                If ex.Number = 2601 Then
                    RetObj.Finish(0, Result.SavedBefore, "")
                Else
                    RetObj.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Banks.SaveData")
                RetObj.Finish(0, Result.Error_, "")
            Finally
                ' Runs on every path, so the owned connection is released even when Close above
                ' was skipped by an exception.
                If Not IsPartOfTransaction Then Cn.Dispose()
            End Try
        End Using
        Return RetObj
    End Function
#End Region

#Region "Delete"
    ''' <summary>
    ''' Delete row by it's identity
    ''' </summary>
    ''' <param name="Serial"></param>
    ''' <returns>EnumDeleteBank.Success if deleted successfully</returns>
    ''' <remarks></remarks>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteBank
        ' Set on the success path and on the failure path outside a transaction. A failure inside
        ' a transaction throws before this is assigned.
        Dim RetObj As EnumDeleteBank

        Dim Cn As SqlConnection = Nothing
        Dim IsPartOfTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            IsPartOfTransaction = True
        End If

        ' Rows affected aren't checked, so a serial that matches nothing still ends as Success.
        Using sqlCmd As New SqlCommand("DELETE FROM Banks WHERE Serial=@Serial", Cn)
            sqlCmd.CommandType = CommandType.Text
            With sqlCmd.Parameters
                .AddWithValue("@Serial", Serial)
            End With 'sqlCmd.Parameters


            Try
                If IsPartOfTransaction Then
                    sqlCmd.Transaction = DBTrans
                Else
                    Cn.Open()
                End If

                sqlCmd.ExecuteNonQuery()
                If Not IsPartOfTransaction Then Cn.Close()
                RetObj = EnumDeleteBank.Success
            Catch ex As Exception
                LogError(ex, " ::Banks.DeleteItem")
                ' Inside a caller's transaction the error is logged and then thrown, so the batch
                ' methods' Catch blocks see it and roll the whole transaction back.
                If IsPartOfTransaction Then Throw New Exception()
                RetObj = EnumDeleteBank.Error_
            Finally
                If Not IsPartOfTransaction Then Cn.Dispose()
            End Try
        End Using
        Return RetObj
    End Function

    ''' <summary>
    ''' Delete a list of items (related in transaction way)
    ''' </summary>
    ''' <param name="Serials"></param>
    ''' <param name="DBTrans"></param>
    ''' <returns>true if all deleted successfully</returns>
    ''' <remarks></remarks>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetObj As Boolean = False
        Dim Cn As SqlConnection = Nothing
        Dim IsPartOfTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            IsPartOfTransaction = True
        End If

        ' Without a caller's transaction one is opened here, so either every listed serial is
        ' deleted or, after a rollback, none is.
        Try
            If Not IsPartOfTransaction Then
                Cn.Open()
                ' DBTrans is ByRef, so a caller that passed Nothing holds this transaction during
                ' the call. It is set back to Nothing once committed or rolled back.
                DBTrans = Cn.BeginTransaction
            End If


            ' Each DeleteItem joins the transaction and throws on failure; the comparison with
            ' Success is a second guard. An empty list deletes nothing, commits an empty
            ' transaction and returns True.
            For Each Serial As Integer In Serials
                If DeleteItem(Serial, DBTrans) <> EnumDeleteBank.Success Then Throw New Exception()
            Next

            If Not IsPartOfTransaction Then
                DBTrans.Commit() 'Commit
                DBTrans = Nothing
                Cn.Close()
            End If
            RetObj = True
        Catch ex As Exception
            LogError(ex, " ::Banks.DeleteSomeItems")
            RetObj = False
            If IsPartOfTransaction Then Throw New Exception()
            ' DBTrans is still Nothing here if Open or BeginTransaction failed, so there is
            ' nothing to roll back.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            Cn.Dispose()
        End Try
        Return RetObj
    End Function

    ''' <summary>
    ''' Delete a list of items (related in transaction way)
    ''' </summary>
    ''' <param name="Filters"></param>
    ''' <param name="DBTrans"></param>
    ''' <returns>true if all deleted successfully</returns>
    ''' <remarks></remarks>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetObj As Boolean = False

        ' Only Serial is selected; the serials found are passed to the list overload, which does
        ' the actual deleting.
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)

        Dim Serials As New List(Of Integer)
        ' The read runs on the caller's transaction when one is given, as SqlClient requires for a
        ' command on a connection that has a transaction open.
        Dim Data As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable hands back an empty DataSet when its query fails outside a transaction,
        ' which gives False here. A filter matching no rows gives an empty list instead, which
        ' deletes nothing and returns True.
        If Data.Tables.Count = 0 Then Return False
        For Each Row As DataRow In Data.Tables(0).Rows
            Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next

        If DeleteSomeItems(Serials, DBTrans) Then RetObj = True

        Return RetObj
    End Function
#End Region

#Region "Get DataTable"
    ''' <summary>
    ''' Get datatable of some records
    ''' </summary>
    ''' <param name="Cols">Columns names (empty list will cause all columns selection)</param>
    ''' <param name="Filters">Search criteria (empty list will not filter results)</param>
    ''' <param name="RowNumber">Only rows with row number between values will be selected (if ste to nothing, no filtration operation will take place)</param>
    ''' <param name="ResultsCount">Specifies top (count) number of selected rows (0 no filter will take place)</param>
    ''' <param name="SortColumns">List of columns to be sorted by , (enter empty list if you don't want to sort); if equals nothing then sort will applay according to the primary field</param>
    ''' <param name="RandomResults">Select random records</param>
    ''' <param name="GroupBy">Columns list</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        ' StrBuider below is a second reference to this same builder, so text appended through
        ' either ends up in the command.
        Dim SqlQuery As New StringBuilder
        Dim AParams As New List(Of SqlParameter)
        Dim RangedTop As Boolean = False

        ' Paging applies only when RowNumber is given and Enable is True. ResultsCount then limits
        ' the outer select rather than the inner one.
        If Not IsNothing(RowNumber) Then
            If RowNumber.Enable Then RangedTop = True
        End If

        'Starting to select
        Dim StrBuider As StringBuilder = SqlQuery
        ' Paged example with Cols [Name, Serial], sorted by Name, rows 11 to 20: "with tbl as
        ' (select Name,Serial,Row_number() over ( order by [Name]) as 'RowNumber' From [banks]
        ' where Serial<>0 )select  * from tbl where RowNumber between 11 and 20 order by
        ' RowNumber", followed by a second statement that counts tbl.
        If RangedTop Then
            StrBuider.Append("with tbl as (select ")
        Else
            StrBuider.Append("select ")
            If ResultsCount > 0 Then
                StrBuider.Append(" top ").Append(ResultsCount).Append(" ")
            End If
        End If

        ' A comma follows every column. In paged mode Row_number() follows the last comma;
        ' otherwise that comma is removed below.
        For Each Item As EnumColumns In Cols
            StrBuider.Append(GetColumnName(Item)).Append(",")
        Next
        If RangedTop Then
            StrBuider.Append("Row_number() over ( order by ")
            Dim OrderByAdded As Boolean = True
            If Not IsNothing(SortColumns) Then
                If SortColumns.Count > 0 Then
                    ' GetSortQuery returns text that begins " order by ", and the window already
                    ' has that keyword, so the prefix is cut off. With RandomResults, ",newid()"
                    ' also joins the window order.
                    StrBuider.Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                Else
                    OrderByAdded = False
                End If
            Else
                OrderByAdded = False
            End If
            If Not OrderByAdded Then
                Dim ColNames As String() = [Enum].GetNames(GetType(EnumColumns))
                ' EnumColumns has a Serial member, so this search succeeds unless a group by leaves
                ' serial out; only then is the Cols(0) line below reached.
                For i As Integer = 0 To ColNames.Length - 1
                    If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                        StrBuider.Append("serial")
                        OrderByAdded = True
                        Exit For
                    End If
                Next
                If Not OrderByAdded Then
                    ' Reached only when grouping leaves serial out. The first selected column then
                    ' numbers the rows, so Cols needs at least one entry in this case.
                    StrBuider.Append(GetColumnName(Cols(0)))
                End If
            End If

            ' The alias is what the outer query filters with between and sorts by.
            StrBuider.Append(") as 'RowNumber'")
        Else
            ' Without paging, this removes the comma after the last column, or selects all
            ' columns when Cols is empty. In paged mode the Row_number column follows the comma
            ' instead.
            If Cols.Count > 0 Then
                StrBuider.Remove(StrBuider.Length - 1, 1)
            Else
                StrBuider.Append("*")
            End If
        End If

        ' Serial<>0 is always present, so every filter from Getfilters can begin with its own "
        ' and " or " or " connector.
        StrBuider.Append(" From [").Append("banks").Append("] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

        'start filtering
        StrBuider.Append(Getfilters(Filters, AParams))

        ' Grouped columns are listed after the filters. Selected columns must be grouped or
        ' aggregated for the database to accept the query; this code doesn't check that.
        If Not IsNothing(GroupBy) Then
            If GroupBy.Count > 0 Then
                StrBuider.Append(" Group by ")
                For Each Item As EnumColumns In GroupBy
                    StrBuider.Append(GetColumnName(Item)).Append(",")
                Next
                StrBuider.Remove(StrBuider.Length - 1, 1)
            End If
        End If

        ' Without paging the sort ends the single SELECT. With paging it sits inside Row_number(),
        ' and the outer query orders by RowNumber.
        If Not RangedTop Then
            StrBuider.Append(GetSortQuery(SortColumns, RandomResults))
        Else
            StrBuider.Append(")select ")
            ' Captures the whole CTE text up to ")select ", so appending " count(*) as RowsCount
            ' from tbl" later repeats the same filters as a second statement. The paged example
            ' returns table d0 with up to ten rows and d1 with one row holding the total match
            ' count.
            Dim CountQuery As String = StrBuider.ToString
            If ResultsCount > 0 Then
                StrBuider.Append(" top ").Append(ResultsCount)
            End If

            StrBuider.Append(" * from tbl")
            ' Bounds are written into the text with CInt, not as parameters. Between includes both
            ' ends, so 11 and 20 give ten rows when enough rows match.
            If RowNumber.Enable Then StrBuider.Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
            StrBuider.Append(" order by RowNumber")
            ' The semicolon makes two statements in one batch. Fill turns each result set into a
            ' table, so paged calls return two tables and unpaged calls one.
            StrBuider.Append(";").Append(CountQuery).Append(" count(*) as RowsCount from tbl")
            CountQuery = Nothing
        End If
        StrBuider = Nothing

        Dim RetObj As New DataSet("D")

        Dim Cn As SqlConnection = Nothing
        ' A connection made here isn't opened; SqlDataAdapter.Fill opens a closed connection and
        ' closes it again when done.
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
        End If
        Using Cmd As New SqlCommand(SqlQuery.ToString, Cn)
            SqlQuery = Nothing
            ' Getfilters numbered each parameter name by the list's count at that moment, so the
            ' names added here don't collide.
            If AParams.Count > 0 Then
                For Each P As SqlParameter In AParams
                    Cmd.Parameters.Add(P)
                Next
                AParams.Clear()
            End If
            AParams = Nothing

            If Not IsNothing(DBTrans) Then Cmd.Transaction = DBTrans
            Using MyDataAdapter As New SqlDataAdapter(Cmd)
                Try
                    MyDataAdapter.Fill(RetObj)
                    For i As Integer = 0 To RetObj.Tables.Count - 1
                        ' Tables are renamed d0, d1 and so on inside the DataSet named "D", so
                        ' callers can find them by these names or by position.
                        RetObj.Tables(i).TableName = "d" & i
                    Next

                Catch ex As Exception
                    LogError(ex, " ::Banks.GetDataTable")
                    ' Outside a transaction a failed query is only logged, and the DataSet comes
                    ' back with whatever tables Fill had added, possibly none. Inside one it is
                    ' thrown with the full exception text, so the caller can roll back.
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try


            End Using
        End Using

        Return RetObj
    End Function
#End Region

#Region "Update DataTable"
    ''' <summary>
    ''' Update System Banks table according to passed datatable
    ''' </summary>
    ''' <param name="Tablex">-If row state is Add the insert will take place
    ''' -If row state is modified then update operation will take place
    ''' -If row state is deleted then delete operation will take place
    ''' If no rows found then no update will take place (return true)
    ''' If a row is inserted then it's serial will be the new serial 
    ''' If succeed true is returned</param>
    ''' <param name="Columns">Columns list to be updated</param>
    ''' <param name="PrimaryColumn">Which one of the columns is the primary column (could be certain column or column of index)</param>
    ''' <param name="DBTrans"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function UpdateDataTable(ByRef Tablex As System.Data.DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetObj As Boolean
        ' Both statements are built once from Columns and reused for every row; only the parameter
        ' values change. Columns [Name, Phone] with key Serial give "Insert Into Banks
        ' ([Name],[Phone]) values (@Name,@Phone); set @newcode=@@identity" and "Update Banks set
        ' Name=@Name,Phone=@Phone where Serial=@Serial".
        Dim SqlInsert As New StringBuilder("Insert Into " & "Banks" & " (")
        Dim SqlUpdate As New StringBuilder("Update " & "Banks" & " set ")

        Dim ColUpdates As New StringBuilder
        For Each Col As EnumColumns In Columns
            SqlInsert.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            ' ColUpdates builds the VALUES list. A comma goes before every name except the first,
            ' so no trailing comma needs removing.
            If ColUpdates.Length <> 0 Then ColUpdates.Append(",")
            ColUpdates.Append("@").Append(GetColumnName(Col))
            SqlUpdate.Append(GetColumnName(Col)).Append("=").Append("@").Append(GetColumnName(Col)).Append(",")
        Next
        ' Removes the trailing comma after the last column name. Columns is expected to hold at
        ' least one column, or this strips the opening bracket instead.
        SqlInsert.Remove(SqlInsert.Length - 1, 1)
        SqlInsert.Append(") values (").Append(ColUpdates.ToString).Append("); set @newcode=@@identity")
        ColUpdates = Nothing

        SqlUpdate.Remove(SqlUpdate.Length - 1, 1)
        SqlUpdate.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=").Append("@").Append(GetColumnName(PrimaryColumn))


        Dim Cn As SqlConnection = Nothing
        Dim IsPartOfTransaction As Boolean = False
        If IsNothing(DBTrans) Then
            Cn = New SqlConnection(ConStr)
        Else
            Cn = DBTrans.Connection
            IsPartOfTransaction = True
        End If

        ' One command serves every row; its text and parameters are replaced per row inside the
        ' transaction.
        Using Cmd As New SqlCommand("", Cn)
            Try
                If Not IsPartOfTransaction Then
                    Cn.Open()
                    ' DBTrans is ByRef, so a caller that passed Nothing holds this transaction
                    ' during the call. It is set back to Nothing once committed or rolled back.
                    DBTrans = Cn.BeginTransaction
                End If

                Cmd.Transaction = DBTrans
                ' Rows are handled in table order, so inserts, updates and deletes interleave.
                ' Unchanged and detached rows match no Case and are skipped.
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                Cmd.CommandText = SqlInsert.ToString
                            Else
                                Cmd.CommandText = SqlUpdate.ToString
                            End If

                            With Cmd.Parameters
                                ' Cleared per row, since inserts carry @newcode and updates carry
                                ' the key parameter instead.
                                .Clear()

                                For Each Col As EnumColumns In Columns
                                    ' Each value is read from the row's column of the same name,
                                    ' so Tablex must contain every listed column. A DBNull value
                                    ' is sent as SQL NULL.
                                    .AddWithValue("@" + GetColumnName(Col), Row(GetColumnName(Col)))
                                Next 'Col

                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' The key value comes from the row's current version, so
                                    ' editing the key column in the DataTable makes the UPDATE
                                    ' look for the new key value.
                                    .AddWithValue("@" + GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With 'Cmd.Parameters

                            Cmd.ExecuteNonQuery()

                            ' The new identity is written into the row's Serial column, whatever
                            ' PrimaryColumn is, so inserted rows need a Serial column. The row
                            ' stays in the Added state, since nothing here accepts changes.
                            If Row.RowState = DataRowState.Added Then Row.Item(GetColumnName(EnumColumns.Serial)) = Cmd.Parameters("@newcode").Value

                        Case DataRowState.Deleted
                            ' Deleted rows have no current version, so the row's Serial is read
                            ' from the original one, whatever PrimaryColumn is, since DeleteItem
                            ' deletes by Serial. Inside this transaction it throws on failure,
                            ' which rolls back the whole batch.
                            DeleteItem(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)

                    End Select

                Next

                ' Only a transaction this method began is committed here; a caller's transaction
                ' is left open for the caller to finish.
                If Not IsPartOfTransaction Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Cn.Close()
                End If
                RetObj = True

            Catch ex As Exception
                LogError(ex, " ::Banks.UpdateDataTable")
                RetObj = False
                ' With a caller's transaction the error is thrown on so the caller rolls back.
                ' Otherwise the own transaction is rolled back, and every row written before the
                ' failure is undone with it.
                If IsPartOfTransaction Then
                    Throw New Exception
                Else
                    If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                    DBTrans = Nothing
                    Cn.Dispose()
                End If

            End Try

        End Using
        Return RetObj

    End Function
#End Region

#Region "Get List of objects of the info class"
    ''' <summary>
    ''' Get list of Object of bankInfo
    ''' </summary>
    ''' <param name="Cols">Columns names (empty list will cause all columns selection)</param>
    ''' <param name="Filters">Search criteria (empty list will not filter results)</param>
    ''' <param name="RowNumber">Only rows with row number between values will be selected (if ste to nothing, no filtration operation will take place)</param>
    ''' <param name="ResultsCount">Specifies top (count) number of selected rows (0 no filter will take place)</param>
    ''' <param name="SortColumns">List of columns to be sorted by , (enter empty list if you don't want to sort); if equals nothing then sort will applay according to the primary field</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of bankInfo)
        ' An empty list means no rows matched; Nothing means the query or a conversion failed.
        Dim RetObj As New List(Of bankInfo)
        Try
            ' RandomResults is always False here. Only Tables(0) is read, so in paged mode the
            ' count table is ignored. A failed query leaves no table, Tables(0) then throws, and
            ' the Catch returns Nothing.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Dim ItemInst As New bankInfo
                ' Fields are filled only for the columns listed in Cols; all others keep their
                ' bankInfo defaults.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Name
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Name = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Serial = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Remarks
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Remarks = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Accno
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Accno = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Phone
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Phone = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Fax
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Fax = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Swiftdata
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Swiftdata = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Person
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Person = CStr(Row(GetColumnName(Col)))
                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Status = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Branch
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Branch = CInt(Row(GetColumnName(Col)))
                        Case EnumColumns.Code
                            If Not IsDBNull(Row(GetColumnName(Col))) Then ItemInst.Code = CInt(Row(GetColumnName(Col)))

                    End Select
                Next

                RetObj.Add(ItemInst)
            Next
        Catch ex As Exception
            LogError(ex, " :: Banks.GetListDataObj")
            ' Any failure, including a value that can't convert, discards the items already built
            ' and returns Nothing, not a partial list.
            RetObj = Nothing
        End Try

        Return RetObj
    End Function
#End Region

#Region "Get Object (used to strongly type collection)"
    ''' <summary>
    ''' Get an object of class bankInfo initialized with parameters passed
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal Remarks As String, ByVal Accno As String, ByVal Phone As String, ByVal Fax As String, ByVal Swiftdata As String, ByVal Person As String, ByVal Status As Integer, ByVal Branch As Integer, ByVal Code As Integer) As bankInfo
        ' Builds the object in memory only: nothing is read from or written to the database, and
        ' the cache is left as it was.
        Dim ItemInst As New bankInfo
        With ItemInst
            .Name = Name
            .Serial = Serial
            .Remarks = Remarks
            .Accno = Accno
            .Phone = Phone
            .Fax = Fax
            .Swiftdata = Swiftdata
            .Person = Person
            .Status = Status
            .Branch = Branch
            .Code = Code
        End With
        Return ItemInst
    End Function
#End Region

#Region "Get & Set Column Data"
    ''' <summary>
    ''' This is the default member, so dao(serial) reads Name. All column properties share one
    ''' pattern. The getter returns the cached object's field when the cached object holds the
    ''' Serial passed, and otherwise loads Serial into the cache. The setter writes the
    ''' single column when UpdateDB is True and updates the cache, if it holds Serial, when
    ''' UpdateInternalObj is True.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' After LoadItem(7), both Name(7) and Phone(7) read from DataObj with no query, while
            ' Name(8) loads row 8 and replaces the cache.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Name
            ' LoadItem returns Nothing when the load fails, and CheckLoaded then throws.
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Name)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                ' The serial goes into the WHERE text as a number and the new value as a
                ' parameter. Only this one column changes; other columns are left as they are.
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                ' With a transaction the UPDATE joins the caller's connection and isn't committed
                ' here; without one it commits on its own connection.
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        ' Inside a transaction the failure is thrown on, with its details, so the
                        ' caller can roll back. Otherwise it is logged and then thrown on, so the
                        ' cache below is not updated.
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Name")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                ' Only a cache that already holds Serial takes the value; otherwise the next
                ' getter loads the row.
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Name = value
            End If
        End Set
    End Property

    Public Property Remarks(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Remarks
            ' Same cache check and reload as Name. A read for another serial replaces the shared
            ' cache, changing what every other column getter returns from it afterwards.
            Return CheckLoaded(LoadItem(Serial), Serial).Remarks
        End Get
        Set(ByVal value As String)
            ' With UpdateDB False only the cache changes. Reads on this instance then return the
            ' new value even though the database still holds the old one.
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Remarks)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Remarks")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Remarks = value
            End If
        End Set
    End Property

    Public Property Accno(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Accno
            Return CheckLoaded(LoadItem(Serial), Serial).Accno
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Accno)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Accno")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Accno = value
            End If
        End Set
    End Property

    Public Property Phone(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Phone
            Return CheckLoaded(LoadItem(Serial), Serial).Phone
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Phone)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Phone")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Phone = value
            End If
        End Set
    End Property

    Public Property Fax(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Fax
            Return CheckLoaded(LoadItem(Serial), Serial).Fax
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Fax)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Fax")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Fax = value
            End If
        End Set
    End Property

    Public Property Swiftdata(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Swiftdata
            Return CheckLoaded(LoadItem(Serial), Serial).Swiftdata
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Swiftdata)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Swiftdata")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Swiftdata = value
            End If
        End Set
    End Property

    Public Property Person(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Person
            Return CheckLoaded(LoadItem(Serial), Serial).Person
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Person)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Person")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Person = value
            End If
        End Set
    End Property

    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Status
            ' The Integer properties follow the same pattern; the value is sent as an integer
            ' parameter and cached in the Integer field.
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Status)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Status")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Status = value
            End If
        End Set
    End Property

    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Branch
            Return CheckLoaded(LoadItem(Serial), Serial).Branch
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Branch)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Branch")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Branch = value
            End If
        End Set
    End Property

    Public Property Code(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then Return DataObj.Code
            Return CheckLoaded(LoadItem(Serial), Serial).Code
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim sqlQuery As New StringBuilder("Update " & "Banks" & " set ")
                Dim ColName As String = GetColumnName(EnumColumns.Code)
                sqlQuery.Append("[").Append(ColName).Append("]=@").Append(ColName)
                sqlQuery.Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)

                Dim Cn As SqlConnection = Nothing
                Dim IsPartOfTransaction As Boolean = False
                If IsNothing(DBTrans) Then
                    Cn = New SqlConnection(ConStr)
                Else
                    Cn = DBTrans.Connection
                    IsPartOfTransaction = True
                End If

                Using sqlCmd As New SqlCommand(sqlQuery.ToString, Cn)
                    sqlQuery = Nothing 'Clear StringBuilder
                    sqlCmd.Parameters.AddWithValue("@" + ColName, value)
                    Try
                        If IsPartOfTransaction Then
                            sqlCmd.Transaction = DBTrans
                        Else
                            Cn.Open()
                        End If
                        sqlCmd.ExecuteNonQuery()
                        If Not IsPartOfTransaction Then Cn.Close()

                    Catch ex As Exception
                        If IsPartOfTransaction Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Banks.Code")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If Not IsPartOfTransaction Then Cn.Dispose()
                    End Try
                End Using

            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then DataObj.Code = value
            End If
        End Set
    End Property

#End Region

    ''' <summary>
    ''' The query builders look up table column names here, so a renamed column only needs its
    ''' string changed in this map.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Remarks
                Return "Remarks"
            Case EnumColumns.Accno
                Return "Accno"
            Case EnumColumns.Phone
                Return "Phone"
            Case EnumColumns.Fax
                Return "Fax"
            Case EnumColumns.Swiftdata
                Return "Swiftdata"
            Case EnumColumns.Person
                Return "Person"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Code
                Return "Code"
            Case EnumColumns.NoColumnName
                Return ""
            ' Reached only by a value outside the enum; ToString then returns its number as text.
            Case Else
                Return Col.ToString()
        End Select
    End Function

#Region "Order By"
    ''' <summary>
    ''' Returns " order by [Col] desc,[Col2]"-style text, or an empty string when there are no sort
    ''' columns and RandomResults is False. [Name desc, Code] with RandomResults gives " order by
    ''' [Name] desc,[Code],newid()", and newid() orders matching rows randomly on every run.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim RetObj As New StringBuilder()
        With RetObj
            If Not IsNothing(SortCols) Then
                If SortCols.Count > 0 Then
                    .Append(" order by ")
                    For Each Item As SortColumn In SortCols

                        ' Names are bracketed and each entry is followed by a comma; the last
                        ' comma is removed after the loop.
                        .Append("[").Append(GetColumnName(Item.Column)).Append("]").Append(IIf(Item.IsDesc, " desc", "")).Append(",")
                    Next
                    .Remove(.Length - 1, 1)
                End If
            End If

            If RandomResults Then
                ' A non-empty builder already holds " order by ", so newid() is appended as one
                ' more sort key; otherwise the clause is started here.
                If RetObj.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return RetObj.ToString
    End Function
#End Region

#Region "Filters"
    ''' <summary>
    ''' Builds the text appended after "where Serial&lt;&gt;0". Each criterion adds its And/Or, an
    ''' optional "(", the column, the operation, the value and an optional ")". Txt, range and other
    ''' values are added to PList as parameters, while Int and list values are written into the text.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim RetObj As New StringBuilder

        If Not IsNothing(Filters) Then
            With RetObj
                Dim AddLine As Boolean = True
                For Each Criterion As Criteria In Filters
                    AddLine = True
                    ' A RangeValues criterion whose RangeInfo has Enable False is skipped whole,
                    ' connector and brackets included, so bracket pairs mustn't depend on it.
                    If Criterion.DataType = EnumDataType.RangeValues Then
                        If Not IsNothing(Criterion.KeyValue) Then
                            AddLine = DirectCast(Criterion.KeyValue, RangeInfo).Enable
                        End If
                    End If

                    If AddLine Then
                        ' Empty_ writes no connector; the others write " and " or " or ". For
                        ' example, a Txt criterion on Name with And_ yields " and Name", then the
                        ' operation text, then "@Name0".
                        Select Case Criterion.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_

                        End Select

                        Select Case Criterion.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        Select Case Criterion.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operation text and "(" come first, so the
                                ' column and value become its two arguments, separated by the ", "
                                ' added below.
                                .Append(GetOperation(Criterion.Operation)).Append("(")
                        End Select

                        Select Case Criterion.ColName
                            Case Is <> EnumColumns.NoColumnName
                                .Append(GetColumnName(Criterion.ColName))
                        End Select
                        Select Case Criterion.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes nothing between column and value, for criteria
                            ' whose value alone completes the condition.
                            Case EnumOperation.NO_Operation

                            Case Else
                                .Append(GetOperation(Criterion.Operation))
                        End Select

                        Select Case Criterion.DataType
                            Case EnumDataType.Txt
                                ' The parameter name is the column name followed by the number of
                                ' parameters already in PList, so each Txt criterion has its own name.
                                Dim PName As String = "@" & GetColumnName(Criterion.ColName) & PList.Count
                                Select Case Criterion.Operation
                                    Case EnumOperation.Contains
                                        ' A Contains value is rewritten by GetSearchQuery into a
                                        ' word expression before it becomes the parameter's value.
                                        PList.Add(New SqlClient.SqlParameter(PName, GetSearchQuery(Criterion.KeyValue.ToString, Criterion.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlClient.SqlParameter(PName, Criterion.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            Case EnumDataType.ListOfInteger
                                .Append(GetSerialsStrFromList(CType(Criterion.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' CInt runs while the text is being built. Getfilters is called
                                ' outside GetDataTable's Try, so a non-numeric value throws out to
                                ' the caller rather than being logged.
                                .Append(CInt(Criterion.KeyValue))
                            Case EnumDataType.RangeValues
                                If AddLine Then
                                    With DirectCast(Criterion.KeyValue, RangeInfo)
                                        ' Each range bound is a parameter numbered by PList.Count, for
                                        ' example "@Status0 And @Status1" after the column and operation.
                                        RetObj.Append("@" & GetColumnName(Criterion.ColName) & PList.Count).Append(" And @").Append(GetColumnName(Criterion.ColName) & (PList.Count + 1))
                                        ' Both names in the text use Count and Count+1 before
                                        ' either Add. Each Add then uses the current Count, so the
                                        ' text and the parameters get the same two names.
                                        PList.Add(New SqlClient.SqlParameter("@" & GetColumnName(Criterion.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlClient.SqlParameter("@" & GetColumnName(Criterion.ColName) & PList.Count, .ToValue))
                                    End With
                                End If
                            ' No_DATA adds no value, for operations that are complete with the
                            ' column alone.
                            Case EnumDataType.No_DATA

                            Case Else
                                ' Any other data type passes KeyValue as a parameter.
                                .Append("@" & GetColumnName(Criterion.ColName) & PList.Count)
                                PList.Add(New SqlClient.SqlParameter("@" & GetColumnName(Criterion.ColName) & PList.Count, Criterion.KeyValue))
                        End Select

                        Select Case Criterion.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select

                        Select Case Criterion.Position
                            Case EnumConditionPosition.CloseBracket
                                ' Closes the bracket an earlier criterion opened with OpenBracket;
                                ' pairing them correctly is up to the caller.
                                .Append(")")
                        End Select
                    End If
                Next 'Criterion
            End With 'SqlQuery
        End If

        Return RetObj.ToString
    End Function
    ''' <summary>
    ''' Joins the words of a Contains search into one expression. Words are split on spaces
    ''' and joined with the ContainsType connector; words inside a quoted phrase are joined with
    ''' near. With And_, 'cash bank' gives 'cash And bank', and 'bank "main office"' gives 'bank And
    ''' "main near office"'.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        ' An empty or all-space string splits into no words and returns an empty string.
        Dim RetObj As New StringBuilder
        ' Empty words from repeated spaces are dropped, so each word gets one connector.
        Dim MyStrs() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Dim i As Integer = 0
        Dim LastWasPhrase As Boolean = False
        With RetObj
            While i < MyStrs.Length
                If i <> 0 Then
                    If LastWasPhrase Then
                        ' Inside a phrase, near joins neighbouring words unless either one is a
                        ' lone quote mark.
                        If (MyStrs(i - 1) <> """") And (MyStrs(i) <> """") Then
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
                ' A word with an odd number of quotes flips phrase mode. A single word quoted at
                ' both ends therefore leaves phrase mode as it was.
                If (MyStrs(i).Length - MyStrs(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If LastWasPhrase Then
                        LastWasPhrase = False
                    Else
                        LastWasPhrase = True
                    End If
                End If
                ' Words are appended unchanged, quotes included, so the phrase keeps its quotes in
                ' the result.
                RetObj.Append(MyStrs(i))
                i += 1
            End While
        End With
        Return RetObj.ToString
    End Function

    ''' <summary>
    ''' Removes the listed common words, every single letter and every single digit,
    ''' case-insensitively, with at most one space on each side. Each match becomes one space, then
    ''' whitespace runs collapse and the ends are trimmed: "the bank of a city" becomes "bank city".
    ''' </summary>
    Function StripNoiseWords(ByVal s As String) As String
        ' noise words for an English search - you will obviously
        ' want to add more!

        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|" & _
        "5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|" & _
        "being|between|both|but|by|came|can|come|could|did|do|does|" & _
        "each|else|for|from|get|got|has|had|he|have|her|here|him|" & _
        "himself|his|how|if|in|into|is|it|its|just|like|make|" & _
        "many|me|might|more|most|much|must|my|never|no|now|of|on|" & _
        "only|or|other|our|out|over|re|said|same|see|should|since|" & _
        "so|some|still|such|take|than|that|the|their|them|then|" & _
        "there|these|they|this|those|through|to|too|under|up|use|" & _
        "very|want|was|way|we|well|were|what|when|where|which|while|" & _
        "who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|" & _
        "p|q|r|s|t|u|v|w|x|y|z)\b\s?"


        Dim Result As String = System.Text.RegularExpressions.Regex.Replace( _
          s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Removing words leaves runs of spaces where neighbours were removed; this collapses each
        ' run to one space before trimming.
        Result = System.Text.RegularExpressions.Regex.Replace(Result, "\s+", " ")

        Return Result.Trim

    End Function
#End Region


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Protected Overridable Overloads Sub Dispose(ByVal disposing As Boolean)
        ' Only drops the cached row, since no connection outlives a call. disposedValue is checked
        ' nowhere else, so the instance still works after Dispose and its getters simply reload.
        If Not Me.disposedValue Then
            Me.DataObj = Nothing

        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    Private disposedValue As Boolean = False        ' To detect redundant calls
    Public Overloads Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region
End Class

Partial Public Class Banks_DAO

    ''' <summary>
    ''' Returns True only when the bank has no moves apart from those with movecode -1 and no rows
    ''' in checks. Both counts run on one open connection, with the command reused and its
    ''' parameters cleared between queries.
    ''' </summary>
    Public Function UserCanDeleteBankAccount(ByVal BankID_ As Integer) As Boolean
        Dim RetObj As Boolean
        Using Cn As New SqlConnection(ConStr)
            Try
                Dim x As Integer = 0
                Cn.Open()
                Using sqlCmnd As New SqlCommand("", Cn)
                    With sqlCmnd
                        .CommandText = "select count(*) from bankmoves where bank=@bank and movecode<>@StartBalanceMoveCode"
                        With .Parameters
                            .Clear()
                            .AddWithValue("@bank", BankID_)
                            ' Moves whose movecode equals this value, passed as
                            ' @StartBalanceMoveCode, are left out of the count.
                            .AddWithValue("@StartBalanceMoveCode", -1)
                        End With 'parametres
                        ' ExecuteScalar returns an Object, converted implicitly when added to x.
                        ' For example, 0 counted moves and 2 checks give x = 2, so the result is
                        ' False.
                        x += .ExecuteScalar()

                        .CommandText = "Select count(*) from [checks] where bank=@bank"
                        With .Parameters
                            .Clear()
                            .AddWithValue("@bank", BankID_)
                        End With 'parametres
                        x += .ExecuteScalar()
                    End With 'SqlCmd

                End Using
                Cn.Close()

                ' Any related move or check gives a positive total and therefore False; only 0
                ' gives True.
                If x = 0 Then RetObj = True Else RetObj = False


            Catch ex As Exception
                LogError(ex.ToString & ":: @Banks_DAO : Partial , Method : UserCanDeleteBankAccount (BankID=" & BankID_ & ")")
                ' Failures are logged with the bank id and thrown as a new exception with a fixed
                ' message, so an error can't be mistaken for a False result.
                Throw New Exception("Internal DAO Exception, Unable to Check for Related Vouchers / Transactions")
            End Try

        End Using
        Return RetObj

    End Function

End Class
