' Data access for the Pos table on SQL Server. It reads one record into a posInfo, saves through
' the Addpos stored procedure, and deletes by serial or by criteria. It also builds filtered,
' sorted, grouped and paged selects, and writes back the added, modified and deleted rows of a
' DataTable. Reads and per-column writes meet in the one-record cache DataObj, which LoadItem
' fills. Every method that takes a SqlTransaction runs on that transaction's connection and never
' opens, commits or closes it; without one it makes its own connection from ConStr, and the
' multi-row writers also begin and commit their own transaction. Column names come from
' GetColumnName, filter text from Getfilters and orderings from GetSortQuery, so SQL text and
' parameter names follow EnumColumns.
Imports System.data
Imports System.data.sqlclient
Imports System.text
Partial Public Class POS_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Cache of one record, shared by LoadItem and every property. A property getter returns its
    ''' field from it only when it holds the Serial passed. Dispose clears it.
    ''' </summary>
    Private DataObj As posInfo = Nothing
    ''' <summary>
    ''' Set by the first Dispose call; later calls find it True and leave DataObj alone.
    ''' </summary>
    Private disposedValue As Boolean = False

#Region " Class For Object  "
    ''' <summary>
    ''' One Pos row held in memory, filled by LoadItem, GetListDataObj or GetObject. Unset strings
    ''' stay "" rather than Nothing, and numbers stay 0, so a null column and a zero column read the
    ''' same once loaded.
    ''' </summary>
    Public Class posInfo
        Public Name As String = ""
        Public Serial As Integer
        Public Status As Integer
        Public Store As Integer
        Public Passx As String = ""
        Public Allowdelete As Integer
        Public Client As Integer
        Public Maingroup As Integer
        Public Pricepolicy As Integer
        Public Branch As Integer
        Public Setupfields As String = ""
        ''' <summary>
        ''' Stays at the Date default when the column is null or not selected. SaveData has no
        ''' parameter for it, so the Servernow property setter is the only writer here.
        ''' </summary>
        Public Servernow As Date
        Public Scode As Integer
    End Class

#End Region
#Region " Class For Search Createria "
    ''' <summary>
    ''' One condition for Getfilters. The column, data type and operation pick the SQL it writes.
    ''' ConditionType chooses the connector in front of it, Position adds a bracket around it, and
    ''' ContainsType is passed to GetSearchQuery for Contains text searches.
    ''' </summary>
    Public Class Criteria
        Public ColName As EnumColumns
        Public DataType As EnumDataType
        ''' <summary>
        ''' Its shape must match DataType: a RangeInfo for RangeValues, a List(Of Integer) for
        ''' ListOfInteger, and something CInt accepts for Int. Getfilters casts it without checking.
        ''' </summary>
        Public KeyValue As Object = New Object
        Public Operation As EnumOperation
        Public ConditionType As EnumCondition_And_Or
        Public Position As EnumConditionPosition
        Public ContainsType As EnumCondition_And_Or
        Public Sub New()

        End Sub

        ''' <summary>
        ''' With the optional arguments left out, the criterion is joined with " and ", has no
        ''' brackets, and joins search words with And.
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

#End Region
#Region " Class for Sort "
    ''' <summary>
    ''' One column of an ORDER BY, rendered by GetSortQuery as [Column] with " desc" appended when
    ''' IsDesc is True.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class
#End Region
#Region " Columns "
    ''' <summary>
    ''' Each value is turned into its SQL column by GetColumnName, and GetListDataObj uses it to
    ''' pick which posInfo field to fill.
    ''' </summary>
    Public Enum EnumColumns
        Name = 0
        Serial = 1
        Status = 2
        Store = 3
        Passx = 4
        Allowdelete = 5
        Client = 6
        Maingroup = 7
        Pricepolicy = 8
        Branch = 9
        Setupfields = 10
        Servernow = 11
        Scode = 12
        ''' <summary>
        ''' Gives an empty column name, which lets a criterion carry only an operation and value.
        ''' Getfilters then writes no column text for it.
        ''' </summary>
        NoColumnName = 13
    End Enum
#End Region
#Region " Delete Item "
    ''' <summary>
    ''' The result of DeleteItem outside a transaction. Inside a transaction, DeleteItem throws
    ''' instead of returning Error_.
    ''' </summary>
    Public Enum EnumDeletePo
        Error_ = 0
        Success = 1  'Succed To delete 
    End Enum


#End Region
#Region " Security Options "
    ''' <summary>
    ''' Each number is a character position in a security string read by CheckSec_SetupFields. With
    ''' "0011", PrintClientNameOnReciept (2) gives True, AllowToReprintDocument (1) gives False, and
    ''' any option past index 3 gives False.
    ''' </summary>
    Public Enum EnumPOS_Security_Options
        None = 0
        AllowToReprintDocument = 1
        PrintClientNameOnReciept = 2
        Restaurants_AllowDeleteOrderItems = 3
        Restaurants_AllowFreeItems = 4
        Restaurants_AllowTotalDiscount = 5
        Restaurants_AllowAddOrderItems = 6
        Restaurants_AllowTransferItemsBetweenTables = 7
        Restaurants_AllowcloseTableandIssueReciept = 8
        Restaurants_AllowCollectPaymentAndFinalizeReciept = 9
        POS_AllowCashiertoAddTotalDiscount = 10
        POS_AllowCashiertoAddRemarks = 11
        POS_AllowCachiertoModifyItemSellingPrice = 12
        POS_AllowEditQty_After_ItemAdding = 13
        POS_PrintRemarks_OnReciept = 14
        POS_UseSellPrice1_optional = 15
        POS_UseSellPrice2_optional = 16
        POS_UseSellPrice3_optional = 17
        POS_UseSellPrice4_optional = 18
        POS_UserCanPutAside_currentReciept_OnMachineAndRunNewOne = 19
        POS_Enable_AddQty_of_LastItem_With_PlusKey = 20
        POS_Enable_ReduceQty_of_LastItem_With_MinusKey = 21
        POS_AllowUnPaidValue_OnClientAccount = 22
        POS_PreventOverCreditSalesForCreditAccounts = 23
    End Enum
#End Region

    ''' <summary>
    ''' Hands the connection string and database name to SoftexDAO. ConStr, used by every query
    ''' here, comes from that base class.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' True only when the character at the option's index is "1". Any other character lets the
    ''' function end without a Return, which in Visual Basic yields False. A Nothing string or an
    ''' index past its end throws inside the Try, and the Catch also returns False.
    ''' </summary>
    Public Shared Function CheckSec_SetupFields(ByVal SecurityString_ As String, ByVal Permission_ As POS_DAO.EnumPOS_Security_Options) As Boolean
        Try
            If SecurityString_(CInt(Permission_)).ToString = "1" Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function


    ''' <summary>
    ''' Same test as CheckSec_SetupFields, but with a raw integer index in place of an option value,
    ''' and with the arguments in the opposite order.
    ''' </summary>
    Private Shared Function CheckSec_PosRawFields(ByVal PermCode_ As Integer, ByVal SecurityString_ As String) As Boolean
        Try
            If SecurityString_(PermCode_).ToString = "1" Then
                Return True
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' Val reads only the leading numeric part of the stored setup value, so "12.5abc" gives 12.5
    ''' and text with no leading number gives 0. CDec then turns the Double into a Decimal.
    ''' </summary>
    Public Shared Function GetAdditionsFixedPrecentage() As Decimal
        Return CDec(Val(SoftexSetupKeys.GetKeyValue(SoftexSetupKeys.EnumSoftexKeyValue.POS_Restaurants_Service_PrecentageCharge)))
    End Function

#Region " Load Item "
    ''' <summary>
    ''' Returns a posInfo for the Serial, and by default makes it the cache shared with the
    ''' properties. Three outcomes are possible. A found row fills the fields whose columns are not
    ''' null. A missing row returns an object with every field at its default, including Serial 0.
    ''' An exception is logged and gives Nothing, and that Nothing also replaces the cache when
    ''' UpdateInternalObj is True.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As posInfo
        Dim Obj As New posInfo
        Using Con As New SqlConnection(ConStr)
            ' Selects every column, but only the thirteen read below are copied, each by name
            ' through GetColumnName. A renamed column would fail here at run time, not at compile
            ' time.
            Using Comm As New SqlCommand("select * from [Pos] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", Con)
                Comm.Parameters.AddWithValue("@Serial", Serial)
                Try
                    Con.Open()
                    Dim Reader As SqlDataReader = Comm.ExecuteReader
                    ' When no row matches, this block is skipped and Obj.Serial stays 0. For
                    ' LoadItem(42) on a missing row, the cache then holds Serial 0, so the next
                    ' getter call for 42 does not match it and loads again.
                    If Reader.Read Then
                        ' Serial is taken from the argument, not from the row, so the match the
                        ' property getters rely on uses exactly the value that was asked for.
                        Obj.Serial = Serial
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Name))) Then
                            Obj.Name = CStr(Reader(GetColumnName(EnumColumns.Name)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Status))) Then
                            Obj.Status = CInt(Reader(GetColumnName(EnumColumns.Status)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Store))) Then
                            Obj.Store = CInt(Reader(GetColumnName(EnumColumns.Store)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Passx))) Then
                            Obj.Passx = CStr(Reader(GetColumnName(EnumColumns.Passx)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Allowdelete))) Then
                            Obj.Allowdelete = CInt(Reader(GetColumnName(EnumColumns.Allowdelete)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Client))) Then
                            Obj.Client = CInt(Reader(GetColumnName(EnumColumns.Client)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Maingroup))) Then
                            Obj.Maingroup = CInt(Reader(GetColumnName(EnumColumns.Maingroup)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Pricepolicy))) Then
                            Obj.Pricepolicy = CInt(Reader(GetColumnName(EnumColumns.Pricepolicy)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Branch))) Then
                            Obj.Branch = CInt(Reader(GetColumnName(EnumColumns.Branch)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Setupfields))) Then
                            Obj.Setupfields = CStr(Reader(GetColumnName(EnumColumns.Setupfields)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Servernow))) Then
                            Obj.Servernow = CDate(Reader(GetColumnName(EnumColumns.Servernow)))
                        End If
                        If Not IsDBNull(Reader(GetColumnName(EnumColumns.Scode))) Then
                            Obj.Scode = CInt(Reader(GetColumnName(EnumColumns.Scode)))
                        End If
                    End If
                    Reader.Close()
                    Reader = Nothing
                    Con.Close()
                Catch ex As Exception
                    LogError(ex, " :: Pos.LoadItem")
                    ' A failed read returns Nothing, not an empty object, so callers must tell it
                    ' apart from the defaults a missing row gives.
                    Obj = Nothing
                End Try
            End Using
        End Using
        ' This runs after the Using blocks whether the read succeeded or not. A caller that wants
        ' the cache kept must pass False.
        If UpdateInternalObj Then
            DataObj = Obj
        End If
        Return Obj
    End Function
#End Region

#Region " Save Data "
    ''' <summary>
    ''' Inserts or updates through the Addpos stored procedure. Each parameter is named @ plus the
    ''' column name, so the procedure's parameter names must match GetColumnName. On success, the
    ''' SaveResult carries the saved serial. On failure it carries serial 0 and Error_, or
    ''' SavedBefore on SQL Server error 2601. Servernow is not sent.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer, ByVal Name As String, ByVal Status As Integer, ByVal Store As Integer, ByVal Passx As String, ByVal Allowdelete As Integer, ByVal Client As Integer, ByVal Maingroup As Integer, ByVal Pricepolicy As Integer, ByVal Branch As Integer, ByVal Setupfields As String, ByVal Scode As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As SaveResult
        Dim Con As SqlConnection
        Dim Res As New SaveResult
        Con = Nothing
        Dim IsTrans As Boolean = False
        ' With a caller's transaction, the command runs on its connection, which is neither opened
        ' nor disposed here. Otherwise a new connection is opened and disposed by this method.
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If
        Using Comm As New SqlCommand("Addpos", Con)
            Comm.CommandType = CommandType.StoredProcedure
            With Comm.Parameters
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Name), Name)
                .AddWithValue("@" & GetColumnName(EnumColumns.Status), Status)
                .AddWithValue("@" & GetColumnName(EnumColumns.Store), Store)
                .AddWithValue("@" & GetColumnName(EnumColumns.Passx), Passx)
                .AddWithValue("@" & GetColumnName(EnumColumns.Allowdelete), Allowdelete)
                .AddWithValue("@" & GetColumnName(EnumColumns.Client), Client)
                .AddWithValue("@" & GetColumnName(EnumColumns.Maingroup), Maingroup)
                .AddWithValue("@" & GetColumnName(EnumColumns.Pricepolicy), Pricepolicy)
                .AddWithValue("@" & GetColumnName(EnumColumns.Branch), Branch)
                .AddWithValue("@" & GetColumnName(EnumColumns.Setupfields), Setupfields)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                ' The procedure sets this output to the new row's serial. It is read only when
                ' Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            If IsTrans Then
                Comm.Transaction = DBTrans
            End If
            Try
                If Not IsTrans Then
                    Con.Open()
                End If
                Comm.ExecuteNonQuery()
                ' Serial 0 means a new row, so the serial the procedure generated is read back
                ' into the local copy and returned. For any other Serial, the passed value is
                ' reported unchanged.
                If Serial = 0 Then
                    Serial = CInt(Comm.Parameters("@newcode").Value)
                End If
                If Not IsTrans Then
                    Con.Close()
                End If
                Res.Finish(Serial, Result.Success, "")
            Catch ex As SqlException
                LogError(ex, " ::Pos.SaveData")
                ' SQL Server error 2601 is a duplicate key in a unique index, reported as
                ' SavedBefore so callers can tell a repeated save from other failures. Both kinds
                ' are logged first.
                If ex.Number = 2601 Then
                    Res.Finish(0, Result.SavedBefore, "")
                Else
                    Res.Finish(0, Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Pos.SaveData")
                Res.Finish(0, Result.Error_, "")
            Finally
                ' Only a connection made here is disposed. A transaction's connection must stay
                ' open for the caller's later commands and commit.
                If Not IsTrans Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function
#End Region

#Region " Delete "
    ''' <summary>
    ''' Removes the row with this serial. Success only means the statement ran: a serial with no row
    ''' still gives Success, because the affected-row count is not checked.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeletePo
        Dim Con As SqlConnection
        Dim Res As EnumDeletePo
        Con = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If
        Using Comm As New SqlCommand("DELETE FROM Pos WHERE Serial=@Serial", Con)
            Comm.CommandType = CommandType.Text
            With Comm.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IsTrans Then
                    Comm.Transaction = DBTrans
                Else
                    Con.Open()
                End If
                ' ExecuteNonQuery's row count is discarded, so deleting zero rows and deleting one
                ' row look the same.
                Comm.ExecuteNonQuery()
                If Not IsTrans Then
                    Con.Close()
                End If
                Res = EnumDeletePo.Success
            Catch ex As Exception
                LogError(ex, " ::Pos.DeleteItem")
                ' Inside a transaction, failure becomes a plain exception without the original
                ' message, after it has been logged. DeleteSomeItems and UpdateDataTable depend on
                ' this throw, not on the return value, to reach their rollback.
                If IsTrans Then
                    Throw New Exception
                End If
                Res = EnumDeletePo.Error_
            Finally
                If Not IsTrans Then
                    Con.Dispose()
                End If
            End Try
        End Using
        Return Res
    End Function

    ''' <summary>
    ''' Deletes all the Serials atomically. Without a caller's transaction it begins its own, and
    ''' since DBTrans is ByRef, the caller's variable holds that transaction during the call; it is
    ''' set back to Nothing once finished. An empty list deletes nothing and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Con As SqlConnection
        Dim Res As Boolean = False
        Con = Nothing
        Dim IsTrans As Boolean = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If
        Try
            If Not IsTrans Then
                ' Beginning a transaction here means every later DeleteItem call runs inside one.
                ' So a failure in any of them throws, and this method's Catch rolls back all
                ' deletions made so far.
                Con.Open()
                DBTrans = Con.BeginTransaction
            End If
            For Each Serial As Integer In Serials
                ' Because DBTrans is always set by now, a failing DeleteItem throws before
                ' returning Error_. This test therefore only adds a second guard.
                If DeleteItem(Serial, DBTrans) <> EnumDeletePo.Success Then
                    Throw New Exception
                End If
            Next
            If Not IsTrans Then
                ' Only a transaction begun here is committed. A caller's transaction is left open
                ' for the caller to commit or roll back.
                DBTrans.Commit()
                DBTrans = Nothing
                Con.Close()
            End If
            Res = True
        Catch ex As Exception
            LogError(ex, " ::Pos.DeleteSomeItems")
            Res = False
            ' With a caller's transaction, the failure is passed on as a new plain exception
            ' without rolling back. Rolling back the whole transaction is left to the caller, and
            ' so is any partial work done in it.
            If IsTrans Then
                Throw New Exception
            End If
            ' Reached only for a transaction begun here: it is rolled back, the caller's ByRef
            ' variable is cleared, and the connection made here is disposed.
            If Not IsNothing(DBTrans) Then
                DBTrans.Rollback()
                DBTrans = Nothing
            End If
            Con.Dispose()
        End Try
        Return Res
    End Function

    ''' <summary>
    ''' Selects the serials matching Filters, then deletes them through the list overload. No
    ''' matches give an empty list, and that overload deletes nothing and returns True. A select
    ''' that failed outside a transaction returns False. With a transaction, both steps run inside
    ''' it.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Cols As List(Of EnumColumns)
        Dim Res As Boolean = False
        Cols = New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        ' Only Serial is selected, with no paging, no limit, no sort and no grouping, so every
        ' matching row is collected.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, Nothing, 0, Nothing, False, Nothing, DBTrans)
        ' GetDataTable returns a DataSet without tables when Fill failed outside a transaction.
        ' That is the only sign of failure available here.
        If Ds.Tables.Count = 0 Then
            Return False
        End If
        For Each Row As DataRow In Ds.Tables(0).Rows
            Serials.Add(CInt(Row(GetColumnName(EnumColumns.Serial))))
        Next
        If DeleteSomeItems(Serials, DBTrans) Then
            Res = True
        End If
        Return Res
    End Function
#End Region

#Region " Get Data "
    ''' <summary>
    ''' Builds one SELECT over [pos] and fills a DataSet whose tables are renamed d0, d1 and so on.
    ''' Without an enabled RowNumber, d0 holds the rows. With one, d0 holds the requested page,
    ''' numbered by RowNumber, and d1 holds RowsCount, the total before paging. Rows with Serial 0
    ''' are always excluded. Cols must not be empty.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing, Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet
        Dim Con As SqlConnection
        Dim Ds As DataSet
        Dim PList As List(Of SqlParameter)
        Dim Query As New StringBuilder
        PList = New List(Of SqlParameter)
        Dim UseRowNumber As Boolean = False
        ' Paging is on only when a RangeInfo is passed and enabled. Otherwise RowNumber is ignored
        ' and ResultsCount becomes a plain TOP.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
            UseRowNumber = True
        End If
        Dim HasOrder As Boolean
        Dim ColNames() As String
        Dim CountQuery As String
        With Query
            If UseRowNumber Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' ResultsCount 0 or less means no limit. In paging mode the TOP is placed on the
                ' outer select instead.
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount).Append(" ")
                End If
            End If
            For Each Col As EnumColumns In Cols
                .Append(GetColumnName(Col)).Append(",")
            Next
            ' In paging mode, the comma left after the last column is kept, because the ROW_NUMBER
            ' expression follows it.
            If UseRowNumber Then
                .Append("Row_number() over ( order by ")
                HasOrder = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", which is cut off
                        ' here because OVER already supplies ORDER BY. For Name descending, the
                        ' OVER clause becomes order by [Name] desc.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        HasOrder = False
                    End If
                Else
                    HasOrder = False
                End If
                If Not HasOrder Then
                    ' EnumColumns contains Serial, so without sort columns the numbering orders by
                    ' serial, and the Cols(0) branch is reached only when a group by leaves serial
                    ' out.
                    ColNames = [Enum].GetNames(GetType(EnumColumns))
                    For i As Integer = 0 To ColNames.Length - 1
                        If ColNames(i).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            HasOrder = True
                            Exit For
                        End If
                    Next
                    If Not HasOrder Then
                        .Append(GetColumnName(Cols(0)))
                    End If
                End If
                .Append(") as 'RowNumber'")
            Else
                ' Outside paging mode, the trailing comma after the last column is dropped.
                .Remove(.Length - 1, 1)
            End If
            ' The fixed Serial<>0 gives every filter from Getfilters a condition to follow. That
            ' is why each criterion there starts with " and " or " or ".
            .Append(" From [pos] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")
            .Append(Getfilters(Filters, PList))
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each GroupCol As EnumColumns In GroupBy
                    .Append(GetColumnName(GroupCol)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If Not UseRowNumber Then
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                ' Everything up to this point, including the WITH block and the word select, is
                ' kept in CountQuery. It is reused below so the count runs over exactly the same
                ' filtered and grouped rows as the page.
                .Append(")select ")
                CountQuery = .ToString
                If ResultsCount > 0 Then
                    .Append(" top ").Append(ResultsCount)
                End If
                .Append(" * from tbl")
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CInt(RowNumber.FromValue)).Append(" and ").Append(CInt(RowNumber.ToValue))
                End If
                .Append(" order by RowNumber")
                ' A second statement is appended. For Cols Name and Serial, page 11 to 20 and no
                ' sort, the full text is: with tbl as (select Name,Serial,Row_number() over (
                ' order by serial) as 'RowNumber' From [pos] where Serial<>0 )select  * from tbl
                ' where RowNumber between 11 and 20 order by RowNumber;, followed by the same WITH
                ' block ending in select  count(*) as RowsCount from tbl.
                .Append(";").Append(CountQuery).Append(" count(*) as RowsCount from tbl")
                CountQuery = Nothing
            End If
        End With
        Ds = New DataSet("D")
        Con = Nothing
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
        End If
        ' With a transaction, its connection is used, and Fill leaves it open afterwards. Without
        ' one, Fill opens and closes the new connection itself.
        Using Comm As New SqlCommand(Query.ToString, Con)
            Query = Nothing
            ' The parameters Getfilters collected are moved onto the command. Their names, such as
            ' @Name0, match the text already built.
            If PList.Count > 0 Then
                For Each Param As SqlParameter In PList
                    Comm.Parameters.Add(Param)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then
                Comm.Transaction = DBTrans
            End If
            Using Adptr As New SqlDataAdapter(Comm)
                Try
                    Adptr.Fill(Ds)
                    ' The adapter would name the tables Table and Table1. They are renamed so
                    ' callers read d0 for rows and, in paging mode, d1 for the count.
                    For i As Integer = 0 To Ds.Tables.Count - 1
                        Ds.Tables(i).TableName = "d" & CStr(i)
                    Next
                Catch ex As Exception
                    LogError(ex, " ::Pos.GetDataTable")
                    ' Outside a transaction, the error is only logged and the possibly empty
                    ' DataSet is returned. Inside one, it is thrown with the full exception text
                    ' so the caller can roll back.
                    If Not IsNothing(DBTrans) Then
                        Throw New Exception(ex.ToString)
                    End If
                End Try
            End Using
        End Using
        Return Ds
    End Function
#End Region

#Region " Update Data Table "
    ''' <summary>
    ''' Writes a DataTable back to Pos by each row's RowState, all inside one transaction. Added
    ''' rows are inserted and their new serial is written into the row's Serial column. Modified
    ''' rows are updated by PrimaryColumn. Deleted rows go through DeleteItem. Unchanged rows are
    ''' skipped. Row states are not accepted afterwards.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim Con As SqlConnection
        Dim Values As StringBuilder
        Dim InsertQuery As New StringBuilder("Insert Into Pos (")
        Dim Res As Boolean
        Dim UpdateQuery As New StringBuilder("Update Pos set ")
        Values = New StringBuilder
        Dim IsTrans As Boolean
        For Each Col As EnumColumns In Columns
            InsertQuery.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If Values.Length <> 0 Then
                Values.Append(",")
            End If
            Values.Append("@").Append(GetColumnName(Col))
            UpdateQuery.Append(GetColumnName(Col)).Append("=@").Append(GetColumnName(Col)).Append(",")
        Next
        InsertQuery.Remove(InsertQuery.Length - 1, 1)
        ' For Columns Name and Status, the insert becomes Insert Into Pos ([Name],[Status]) values
        ' (@Name,@Status); set @newcode=@@identity. The identity is returned through an output
        ' parameter.
        InsertQuery.Append(") values (").Append(Values.ToString).Append("); set @newcode=@@identity")
        Values = Nothing
        UpdateQuery.Remove(UpdateQuery.Length - 1, 1)
        ' For the same columns with PrimaryColumn Serial, the update becomes Update Pos set
        ' Name=@Name,Status=@Status where Serial=@Serial.
        UpdateQuery.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Con = Nothing
        IsTrans = False
        If IsNothing(DBTrans) Then
            Con = New SqlConnection(ConStr)
        Else
            Con = DBTrans.Connection
            IsTrans = True
        End If
        Using Comm As New SqlCommand("", Con)
            Try
                If Not IsTrans Then
                    Con.Open()
                    ' Own connection and transaction, as in DeleteSomeItems. Because DBTrans is
                    ' ByRef, the caller's variable holds this transaction until commit or rollback
                    ' clears it.
                    DBTrans = Con.BeginTransaction
                End If
                Comm.Transaction = DBTrans
                ' Rows are handled in table order on one command, whose text and parameters are
                ' replaced for each row. The Columns list must name columns that exist in Tablex,
                ' since values are read by column name.
                For Each Row As DataRow In Tablex.Rows
                    Select Case Row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If Row.RowState = DataRowState.Added Then
                                Comm.CommandText = InsertQuery.ToString
                            Else
                                Comm.CommandText = UpdateQuery.ToString
                            End If
                            With Comm.Parameters
                                .Clear()
                                For Each Col As EnumColumns In Columns
                                    .AddWithValue("@" & GetColumnName(Col), Row(GetColumnName(Col)))
                                Next
                                If Row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    ' Only updates carry the key as a parameter, taken from the
                                    ' row's current value.
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), Row(GetColumnName(PrimaryColumn)))
                                End If
                            End With
                            Comm.ExecuteNonQuery()
                            If Row.RowState = DataRowState.Added Then
                                ' The identity read back is stored in the Serial column, whatever
                                ' PrimaryColumn is, so Tablex must have a Serial column when it
                                ' has added rows.
                                Row(GetColumnName(EnumColumns.Serial)) = Comm.Parameters("@newcode").Value
                            End If
                        Case DataRowState.Deleted
                            ' A deleted row's current values cannot be read, so the serial comes
                            ' from the Original version. DBTrans is always set here, so a failed
                            ' delete throws into the Catch below, not returning Error_.
                            DeleteItem(CInt(Row(GetColumnName(EnumColumns.Serial), DataRowVersion.Original)), DBTrans)
                    End Select
                Next
                If Not IsTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    Con.Close()
                End If
                Res = True
            Catch ex As Exception
                LogError(ex, " ::Pos.UpdateDataTable")
                Res = False
                ' As in DeleteSomeItems, a caller's transaction gets a plain exception and no
                ' rollback. Only a transaction begun here is rolled back and its connection
                ' disposed.
                If IsTrans Then
                    Throw New Exception
                End If
                If Not IsNothing(DBTrans) Then
                    DBTrans.Rollback()
                    DBTrans = Nothing
                End If
                Con.Dispose()
            End Try
        End Using
        Return Res
    End Function
#End Region

#Region " Get List Of Objects "
    ''' <summary>
    ''' Runs GetDataTable without a transaction and without random order, and turns each row of d0
    ''' into a posInfo. Only the fields named in Cols are filled; the rest keep their defaults. A
    ''' failed select has no table d0, so the lookup throws, and the Catch returns Nothing.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing, Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of posInfo)
        Dim Lst As New List(Of posInfo)
        Dim Obj As posInfo
        Try
            ' In paging mode, the extra RowNumber column is ignored because it is not in Cols, and
            ' the count in d1 is not read.
            For Each Row As DataRow In GetDataTable(Cols, Filters, RowNumber, ResultsCount, SortColumns, False, GroupBy).Tables(0).Rows
                Obj = New posInfo
                ' Values are read by column name, so Cols must match the columns actually
                ' selected. With a GroupBy, those are the grouped columns.
                For Each Col As EnumColumns In Cols
                    Select Case Col
                        Case EnumColumns.Name
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Name = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Serial
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Serial = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Status
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Status = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Store
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Store = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Passx
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Passx = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Allowdelete
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Allowdelete = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Client
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Client = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Maingroup
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Maingroup = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Pricepolicy
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Pricepolicy = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Branch
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Branch = CInt(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Setupfields
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Setupfields = CStr(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Servernow = CDate(Row(GetColumnName(Col)))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(Row(GetColumnName(Col))) Then
                                Obj.Scode = CInt(Row(GetColumnName(Col)))
                            End If
                    End Select
                Next
                Lst.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Pos.GetListDataObj")
            ' Any failure discards the rows already converted, so the caller gets Nothing, never a
            ' partial list.
            Lst = Nothing
        End Try
        Return Lst
    End Function

    ''' <summary>
    ''' Builds a posInfo from the arguments alone, with no database access and no change to the
    ''' cache.
    ''' </summary>
    Public Function GetObject(ByVal Name As String, ByVal Serial As Integer, ByVal Status As Integer, ByVal Store As Integer, ByVal Passx As String, ByVal Allowdelete As Integer, ByVal Client As Integer, ByVal Maingroup As Integer, ByVal Pricepolicy As Integer, ByVal Branch As Integer, ByVal Setupfields As String, ByVal Servernow As Date, ByVal Scode As Integer) As posInfo
        Dim Obj As New posInfo
        With Obj
            .Name = Name
            .Serial = Serial
            .Status = Status
            .Store = Store
            .Passx = Passx
            .Allowdelete = Allowdelete
            .Client = Client
            .Maingroup = Maingroup
            .Pricepolicy = Pricepolicy
            .Branch = Branch
            .Setupfields = Setupfields
            .Servernow = Servernow
            .Scode = Scode
        End With
        Return Obj
    End Function
#End Region

#Region " Properties "
    ''' <summary>
    ''' Default property, so dao(serial) reads or writes Name. A cache that does not hold Serial makes
    ''' the getter load the record, and the loaded record then becomes the cache.
    ''' </summary>
    Default Public Property Name(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            ' The cache is used only when it holds this Serial.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Name
            End If
            ' The getter's UpdateDB, UpdateInternalObj and DBTrans arguments play no part. The
            ' read runs through LoadItem on its own connection, outside any transaction the caller
            ' holds.
            Return CheckLoaded(LoadItem(Serial), Serial).Name
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Name)
                ' Serial is an Integer, so it is written into the text as digits, while the value
                ' goes in as a parameter. Setting dao(7) to "Till" sends Update Pos set
                ' [Name]=@Name where Serial=7. A serial with no row updates nothing and raises no
                ' error.
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    ' AddWithValue infers the SQL type from the value: a String here, an Integer
                    ' or Date in the sibling setters.
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        ' Inside a caller's transaction the failure is thrown, carried by a new
                        ' Exception, before anything is logged, and the caller must catch it and
                        ' roll back. Outside a transaction it is logged and rethrown, so the caller
                        ' sees that the write failed.
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Name")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            ' This runs only after a successful write or when UpdateDB is False. The cache takes
            ' the value only when it holds this Serial; otherwise it is left as it is.
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Name = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Status follows the Name pattern: the cache is used only for its own Serial, and a failed
    ''' write outside a transaction is rethrown before it reaches the cache.
    ''' </summary>
    Public Property Status(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Status
            End If
            ' A missing row still returns a posInfo, so the getter yields 0 here, after the object
            ' has passed through CheckLoaded.
            Return CheckLoaded(LoadItem(Serial), Serial).Status
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Status)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Status")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Status = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Store follows the Name pattern. With UpdateDB False and UpdateInternalObj True, the setter
    ''' only changes the cached Store, and only when the cache holds this Serial.
    ''' </summary>
    Public Property Store(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Store
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Store
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Store)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Store")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Store = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Passx follows the Name pattern. The value is sent as a String parameter, and a null column
    ''' reads back as "".
    ''' </summary>
    Public Property Passx(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Passx
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Passx
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Passx)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Passx")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Passx = value
                End If
            End If
        End Set
    End Property

    Public Property Allowdelete(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Allowdelete
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Allowdelete
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Allowdelete)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Allowdelete")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Allowdelete = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Client follows the Name pattern; a cache holding another Serial is left as it is.
    ''' </summary>
    Public Property Client(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Client
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Client
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Client)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Client")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Client = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Maingroup follows the Name pattern. With a transaction, the update joins it, and a failure
    ''' arrives as a new exception wrapping the original, before anything is logged.
    ''' </summary>
    Public Property Maingroup(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Maingroup
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Maingroup
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Maingroup)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Maingroup")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Maingroup = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Pricepolicy follows the Name pattern. The getter reads the cache only for its own Serial;
    ''' any other Serial reloads and replaces the cache.
    ''' </summary>
    Public Property Pricepolicy(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Pricepolicy
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Pricepolicy
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Pricepolicy)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Pricepolicy")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Pricepolicy = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Branch follows the Name pattern. The setter never reloads the record, so the cache only
    ''' changes when it already holds this Serial.
    ''' </summary>
    Public Property Branch(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Branch
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Branch
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Branch)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Branch")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Branch = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Setupfields follows the Name pattern and holds a string. A null column reads back as "".
    ''' </summary>
    Public Property Setupfields(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Setupfields
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Setupfields
        End Get
        Set(ByVal value As String)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Setupfields)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Setupfields")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
                    End Try
                End Using
            End If
            If UpdateInternalObj Then
                If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                    DataObj.Setupfields = value
                End If
            End If
        End Set
    End Property

    ''' <summary>
    ''' Servernow follows the Name pattern. This setter is the only writer of the column here, since
    ''' SaveData does not send it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Servernow
        End Get
        Set(ByVal value As Date)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Servernow)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Servernow")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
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

    ''' <summary>
    ''' Scode follows the Name pattern, and its value is sent as an Integer parameter.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, Optional ByVal UpdateDB As Boolean = True, Optional ByVal UpdateInternalObj As Boolean = True, Optional ByVal DBTrans As SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            End If
            Return CheckLoaded(LoadItem(Serial), Serial).Scode
        End Get
        Set(ByVal value As Integer)
            If UpdateDB Then
                Dim ColName As String
                Dim Con As SqlConnection
                Dim Query As New StringBuilder("Update Pos set ")
                ColName = GetColumnName(EnumColumns.Scode)
                Query.Append("[").Append(ColName).Append("]=@").Append(ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                Con = Nothing
                Dim IsTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    Con = New SqlConnection(ConStr)
                Else
                    Con = DBTrans.Connection
                    IsTrans = True
                End If
                Using Comm As New SqlCommand(Query.ToString, Con)
                    Query = Nothing
                    Comm.Parameters.AddWithValue("@" & ColName, value)
                    Try
                        If IsTrans Then
                            Comm.Transaction = DBTrans
                        Else
                            Con.Open()
                        End If
                        Comm.ExecuteNonQuery()
                        If Not IsTrans Then
                            Con.Close()
                        End If
                    Catch ex As Exception
                        If IsTrans Then
                            Throw New Exception(ex.Message, ex)
                        End If
                        LogError(ex, " ::Pos.Scode")
                        Throw
                    Finally
                        If Not IsTrans Then
                            Con.Dispose()
                        End If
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
#End Region

#Region " Helpers "
    ''' <summary>
    ''' Maps each EnumColumns value to its column in Pos. The same text serves as column name,
    ''' DataRow key and, with @ in front, parameter name.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Name
                Return "Name"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Status
                Return "Status"
            Case EnumColumns.Store
                Return "Store"
            Case EnumColumns.Passx
                Return "Passx"
            Case EnumColumns.Allowdelete
                Return "Allowdelete"
            Case EnumColumns.Client
                Return "Client"
            Case EnumColumns.Maingroup
                Return "Maingroup"
            Case EnumColumns.Pricepolicy
                Return "Pricepolicy"
            Case EnumColumns.Branch
                Return "Branch"
            Case EnumColumns.Setupfields
                Return "Setupfields"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.NoColumnName
                Return ""
            ' A number cast to EnumColumns outside 0 to 13 falls here and becomes its digits; for
            ' example, 20 gives "20".
            Case Else
                Return Col.ToString
        End Select
    End Function

    ''' <summary>
    ''' Builds the ORDER BY tail. Name descending plus Serial gives " order by [Name]
    ''' desc,[Serial]". RandomResults then adds ",newid()". With no sort columns, RandomResults
    ''' alone gives " order by newid() ", and neither gives "".
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim SortQuery As New StringBuilder
        With SortQuery
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each SortCol As SortColumn In SortCols
                    .Append("[").Append(GetColumnName(SortCol.Column)).Append("]").Append(IIf(SortCol.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If
            If RandomResults Then
                ' newid() gives each row a new random value, so appended after real sort columns
                ' it only shuffles rows that tie on them.
                If SortQuery.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return SortQuery.ToString
    End Function

    ''' <summary>
    ''' Turns the criteria into text placed after "Serial&lt;&gt;0". Each enabled criterion writes,
    ''' in order: its And/Or connector (none for Empty_), "(" for OpenBracket, the column, the
    ''' operation, the value, and ")" for CloseBracket. Text values become parameters named after
    ''' their column and numbered by their place in PList, so a column can carry several Txt
    ''' criteria per query. Int and list values are written straight into the text; range and
    ''' other values become parameters too.
    ''' </summary>
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim FilterStr As New StringBuilder
        Dim IsEnabled As Boolean
        If Not IsNothing(Filters) Then
            With FilterStr
                IsEnabled = True
                For Each Crit As Criteria In Filters
                    IsEnabled = True
                    ' A disabled range criterion is skipped entirely, together with its connector
                    ' and any bracket it carries, so bracket pairs must not rely on such criteria.
                    ' A KeyValue that is not a RangeInfo throws on this cast.
                    If Crit.DataType = EnumDataType.RangeValues AndAlso Not IsNothing(Crit.KeyValue) Then
                        IsEnabled = CType(Crit.KeyValue, RangeInfo).Enable
                    End If
                    If IsEnabled Then
                        Select Case Crit.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case EnumCondition_And_Or.Empty_
                        End Select
                        Select Case Crit.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select
                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                ' For Contains, the operation text from GetOperation comes first,
                                ' followed by "(", then the column, ", ", the parameter and a
                                ' closing ")".
                                .Append(GetOperation(Crit.Operation)).Append("(")
                        End Select
                        Select Case Crit.ColName
                            ' NoColumnName writes no column text, so the condition consists only
                            ' of the operation and the value.
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append(GetColumnName(Crit.ColName))
                        End Select
                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                .Append(", ")
                            Case EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Crit.Operation))
                        End Select
                        Select Case Crit.DataType
                            Case EnumDataType.Txt
                                Select Case Crit.Operation
                                    Case EnumOperation.Contains
                                        ' For a Contains search, the text first passes through
                                        ' GetSearchQuery with the criterion's ContainsType. The
                                        ' parameter then holds the joined search expression, not
                                        ' the raw text.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crit.ColName) & PList.Count, CObj(GetSearchQuery(Crit.KeyValue.ToString, Crit.ContainsType))))
                                    Case Else
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crit.ColName) & PList.Count, CObj(Crit.KeyValue.ToString)))
                                End Select
                                .Append("@").Append(GetColumnName(Crit.ColName)).Append(PList.Count - 1)
                            Case EnumDataType.ListOfInteger
                                ' The text GetSerialsStrFromList makes from the list goes straight
                                ' into the SQL; no parameter is added.
                                .Append(GetSerialsStrFromList(CType(Crit.KeyValue, List(Of Integer))))
                            Case EnumDataType.Int
                                ' An Int value goes into the text as digits. A KeyValue that CInt
                                ' cannot convert throws here, during query building, which is
                                ' before GetDataTable's Try, so that exception reaches its caller
                                ' unlogged.
                                .Append(CInt(Crit.KeyValue))
                            Case EnumDataType.RangeValues
                                If IsEnabled Then
                                    With CType(Crit.KeyValue, RangeInfo)
                                        ' The two bounds take consecutive numbered names. For a
                                        ' Store range as the first parameter, the text becomes
                                        ' @Store0 And @Store1, placed after the operation text.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crit.ColName) & PList.Count, CObj(.FromValue)))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Crit.ColName) & PList.Count, CObj(.ToValue)))
                                        FilterStr.Append(PList(PList.Count - 2).ParameterName).Append(" And ").Append(PList(PList.Count - 1).ParameterName)
                                    End With
                                End If
                            Case EnumDataType.No_DATA
                            Case Else
                                ' Any other data type sends KeyValue as a parameter.
                                PList.Add(New SqlParameter("@" & GetColumnName(Crit.ColName) & PList.Count, CObj(Crit.KeyValue)))
                                .Append("@").Append(GetColumnName(Crit.ColName)).Append(PList.Count - 1)
                        End Select
                        Select Case Crit.Operation
                            Case EnumOperation.Contains
                                .Append(")")
                        End Select
                        Select Case Crit.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next
            End With
        End If
        Return FilterStr.ToString
    End Function

    ''' <summary>
    ''' Joins space-separated words with " And " or " Or ", or with nothing for Empty_. Words
    ''' between a word with an odd number of quotes and the next such word are joined with " near "
    ''' instead.
    ''' Example with And: red "hot dog" pan gives red And "hot near dog" And pan.
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ByVal ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim i As Integer
        Dim InQuotes As Boolean
        Dim Words() As String
        Dim SearchQuery As New StringBuilder
        ' The empty words that repeated spaces would produce are dropped.
        Words = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        i = 0
        InQuotes = False
        With SearchQuery
            ' Each word is appended as written, quotes included. Only the separators placed before
            ' it depend on the quote mode.
            Do While i < Words.Length
                If i <> 0 Then
                    If InQuotes Then
                        ' No " near " is written next to a word that is only a quote. With And,
                        ' red " hot dog " gives red And "hot near dog".
                        If Not Words(i - 1) = """" And Not Words(i) = """" Then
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
                ' A word with an odd number of quotes toggles quote mode. A one-word quote such as
                ' "hot" therefore leaves the mode as it was.
                If (Words(i).Length - Words(i).Replace("""", "").Length) Mod 2 = 1 Then
                    If InQuotes Then
                        InQuotes = False
                    Else
                        InQuotes = True
                    End If
                End If
                SearchQuery.Append(Words(i))
                i += 1
            Loop
        End With
        Return SearchQuery.ToString
    End Function

    ''' <summary>
    ''' Removes common short English words, single letters and single digits, ignoring case, then
    ''' collapses whitespace and trims. "The red car" gives "red car".
    ''' </summary>
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Each listed word must stand alone between word boundaries, and takes at most one
        ' whitespace character on each side with it.
        Dim NoiseWords As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        Dim Cleaned As String = System.Text.RegularExpressions.Regex.Replace(s, NoiseWords, " ", System.Text.RegularExpressions.RegexOptions.IgnoreCase)
        ' Each removed word leaves a space in its place, so runs of whitespace are collapsed to
        ' one before the ends are trimmed.
        Cleaned = System.Text.RegularExpressions.Regex.Replace(Cleaned, "\s+", " ")
        Return Cleaned.Trim
    End Function
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Only the first call clears the cached record. The instance can still be used afterwards, and
    ''' the next getter reloads from the database.
    ''' </summary>
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
            DataObj = Nothing
        End If
        Me.disposedValue = True
    End Sub

    ''' <summary>
    ''' Suppressing finalization tells the garbage collector not to call a finalizer for this object
    ''' after Dispose.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
