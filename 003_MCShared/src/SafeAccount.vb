' Records cash-safe movements in the safemoves table and keeps the rows that point at them
' consistent. An instance is bound to one safe by the serial given to its constructor, and it
' reads that safe's balance, per-coin balances and single rows, each on a fresh connection. The
' shared members either run on a connection and transaction the caller has already opened, which
' is the job of every method whose name ends in InTrans and of UpdateSafeMoveGroupKey, or they
' open their own. DeleteSafeMove removes a move together with its dependent rows in other tables,
' inside one transaction that it either creates or receives from the caller.
Imports System.Data.SqlClient
Imports System.Text
Imports SoftexEngine.Softex_Library_Variables_and_Routines
Public Class SafeAccount
    Implements IDisposable

#Region " Enumerations "
    Public Enum EnumSafeMoveDirection
        OutDocument = 0
        InDocument = 1
    End Enum
    ''' <summary>
    ''' Names the safemoves columns that GetSafeMoveRecordObj reads. GetColumnName turns each value
    ''' into the column name used on the data reader.
    ''' </summary>
    Public Enum EnumColumns
        movedate
        serial
        safe
        qtyin
        qtyout
        scode
        movetext
        flag
        movecode
        sidecode
        code
        check
        bankmove
        sidename
        pos
        adjustment
        servernow
        cc
        coin
        coinrate
        groupkey
        Collector
        PaidToPersonName
        PaidToIDNo
    End Enum
    Public Enum EnumCashDirection
        CashOut = 0
        CashIn = 1
    End Enum
#End Region

    ''' <summary>
    ''' Serial of the safe this instance works on. It filters safemoves.safe in Balance and in
    ''' GetAllCoinsBalancesReport, and the constructor sets it.
    ''' </summary>
    Private Serial As Integer = 0
    Private ConnStr As String = ""
    ''' <summary>
    ''' Runs a query on every read and caches nothing. The result is the sum of qtyin-qtyout over
    ''' all of the safe's moves, and isnull gives 0 when the safe has no moves. For example, moves
    ''' of (in 100, out 0), (in 0, out 30) and (in 0, out 20) give 50. Any error is logged and also
    ''' returns 0, so a 0 alone cannot tell an empty safe from a failed query.
    ''' </summary>
    Public ReadOnly Property Balance() As Decimal
        Get
            Using CN As New SqlConnection(Me.ConnStr)
                Try
                    Dim balanceValue As Decimal
                    Using CMD As New SqlCommand("select isnull(sum(qtyin-qtyout),0) from safemoves where safe=@serial", CN)
                        With CMD.Parameters
                            .AddWithValue("@serial", Me.Serial)
                        End With
                        CN.Open()
                        ' ExecuteScalar returns Object, and the assignment converts it to Decimal
                        ' implicitly.
                        balanceValue = CMD.ExecuteScalar
                        CN.Close()
                        Return balanceValue
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return 0
                End Try
            End Using
        End Get
    End Property

    Public Sub New(ByVal SafeCode_ As Integer)
        Me.Serial = SafeCode_
        ' Every instance member uses this connection string. Each call opens and disposes its own
        ' SqlConnection with it.
        Me.ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)
    End Sub

#Region " Actions on multiple rows / dismissed rows "
#Region " Safe moves "
    Public Shared Function AddSafeMoveInTrans(ByVal SerialToEdit As Integer, ByVal Safe As Integer, ByVal MoveDate As Integer, ByVal qtyin As Decimal, ByVal qtyout As Decimal, ByVal scode As Integer, ByVal movetext As String, ByVal flag As Integer, ByVal movecode As Integer, ByVal sidecode As Integer, ByVal code As Integer, ByVal check As Integer, ByVal bankmove As Integer, ByVal sidename As String, ByVal pos As Integer, ByVal cc As Integer, ByVal coin As Integer, ByVal coinrate As Decimal, ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction, ByVal GroupKey As Integer, ByVal Adjustment As Integer, ByVal Collector As Integer, ByVal PaidToPersonName As String, ByVal PaidToIDNo As String) As Integer
        Dim cmd As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("addsafemove", CN, DBTrans, True, True, False, False)
        With cmd.Parameters
            .AddWithValue("@safe", Safe)
            .AddWithValue("@movedate", MoveDate)
            .AddWithValue("@qtyin", qtyin)
            .AddWithValue("@qtyout", qtyout)
            .AddWithValue("@scode", scode)
            .AddWithValue("@movetext", movetext)
            .AddWithValue("@flag", flag)
            .AddWithValue("@movecode", movecode)
            .AddWithValue("@sidecode", sidecode)
            .AddWithValue("@code", code)
            .AddWithValue("@check", check)
            .AddWithValue("@bankmove", bankmove)
            .AddWithValue("@sidename", sidename)
            .AddWithValue("@pos", pos)
            .AddWithValue("@cc", cc)
            .AddWithValue("@coin", coin)
            .AddWithValue("@coinrate", coinrate)
            .AddWithValue("@groupkey", GroupKey)
            .AddWithValue("@adjustment", Adjustment)
            .AddWithValue("@collector", Collector)
            .AddWithValue("@PaidToPersonName", PaidToPersonName)
            .AddWithValue("@PaidToIDNo", PaidToIDNo)
            ' A SerialToEdit of 0 means no @serial is sent to the procedure. Any non-zero value is
            ' passed on as @serial.
            If SerialToEdit <> 0 Then
                .AddWithValue("@serial", SerialToEdit)
            End If
        End With
        cmd.ExecuteNonQuery()
        ' cmd is not disposed here, unlike the commands in the other methods.
        Return cmd.Parameters("@newcode").Value
    End Function
    ''' <summary>
    ''' Changes only the groupkey of the one move with the given serial, inside the caller's
    ''' transaction. DeleteSafeMove later finds Exchange_Currency moves by a groupkey equal to a
    ''' move's serial, so this key is what ties such moves together.
    ''' </summary>
    Public Shared Sub UpdateSafeMoveGroupKey(ByVal SafeMoveID As Integer, ByVal GroupKey As Integer, ByRef CN As SqlConnection, ByRef DBTrans As SqlTransaction)
        Using CMD As New SqlCommand("update safemoves set groupkey=@groupkey where serial=@serial", CN, DBTrans)
            With CMD.Parameters
                .AddWithValue("@groupkey", GroupKey)
                .AddWithValue("@serial", SafeMoveID)
            End With
            CMD.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Gives the largest existing code for this direction and safe plus one. For example, if
    ''' getmaxsafemovecode returns 57, the result is 58. Because the command runs inside the
    ''' caller's transaction, it also sees rows that transaction has inserted but not yet committed.
    ''' </summary>
    Public Shared Function GetNextSafeMoveCodeInTrans(ByVal Direction As EnumSafeMoveDirection, ByRef CN As SqlClient.SqlConnection, ByRef Dbtrans As SqlClient.SqlTransaction, ByVal _Safe As Integer) As Integer
        Dim nextCode As Integer

        Using CMD As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("getmaxsafemovecode", CN, Dbtrans, False, False, False, False)
            With CMD.Parameters
                .AddWithValue("@flag", Direction)
                .AddWithValue("@safe", _Safe)
            End With
            nextCode = CMD.ExecuteScalar + 1
        End Using
        Return nextCode
    End Function
    ''' <summary>
    ''' Works the same way as GetNextSafeMoveCodeInTrans but on its own connection and outside any
    ''' transaction. On any error it logs and returns 0 instead of throwing.
    ''' </summary>
    Public Shared Function GetNextSafeMoveCode(ByVal Direction As EnumSafeMoveDirection, ByVal _Safe As Integer) As Integer
        Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim nextCode As Integer
                Using CMD As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("getmaxsafemovecode", CN, False, False, False, False)
                    With CMD.Parameters
                        .AddWithValue("@flag", Direction)
                        .AddWithValue("@safe", _Safe)
                    End With
                    CN.Open()
                    nextCode = CMD.ExecuteScalar + 1
                    CN.Close()
                End Using
                Return nextCode
            Catch ex As Exception
                LogError(ex.ToString & " :: SafeAccount.GetNextSafeMoveCode")
                Return 0
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns True on success. When it owns the transaction and fails, it returns Nothing, which a
    ''' Boolean function converts to False. DeleteMasterRecord=False keeps the safemoves row but
    ''' still cleans the linked rows, and ProcessLinkedRecords=False deletes only that row. An audit
    ''' log entry is written only when DeleteReason_ is not blank.
    ''' </summary>
    Public Shared Function DeleteSafeMove(ByVal SafeMoveSerial_ As Integer, ByVal MoveCode As Integer, ByVal Scode_ As Integer, Optional ByRef DBtrans_ As SqlTransaction = Nothing, Optional ByVal DeleteMasterRecord As Boolean = True, Optional ByVal ProcessLinkedRecords As Boolean = True, Optional ByVal DeleteReason_ As String = "") As Boolean
        ' A serial of 0 stops here before any database work, and the caller gets False.
        If SafeMoveSerial_ = 0 Then Return Nothing
        Using CN As New SqlConnection(GetConStr)
            Dim trans As SqlTransaction = Nothing
            Try
                Dim ItemInfo As String = ""
                Dim ActionCategory As Integer
                ' The audit text and the delete/cancel category are read on a separate connection,
                ' outside the transaction. So they must be read before any row is deleted. A move
                ' with zero qtyin is logged as Delete, any other as unClear (cancelled cash in).
                Using SafeMoves_Dao_ As SafeMoves_DAO = New SafeMoves_DAO(GetConStr, DB.GetDBName)
                    ItemInfo = SafeMoves_Dao_.ToString_Details(SafeMoveSerial_)
                    If SafeMoves_Dao_.Qtyin(SafeMoveSerial_) = 0 Then 'delete
                        ActionCategory = MCUsersLogs_DAO.EnumActionReason.Delete
                    Else 'cancel
                        ActionCategory = MCUsersLogs_DAO.EnumActionReason.unClear
                    End If
                End Using
                ' The local connection is opened and a transaction begun only when the caller
                ' passed none. Otherwise CN stays closed and unused, and every command runs on
                ' trans.Connection, the caller's connection.
                If IsNothing(DBtrans_) Then
                    CN.Open()
                End If
                If IsNothing(DBtrans_) Then
                    trans = CN.BeginTransaction
                Else
                    trans = DBtrans_
                End If
                ' This one command object is reused for most of the statements that follow. Its
                ' @codex parameter, the move serial, stays bound for every later CommandText that
                ' references @codex.
                Using CMD As New SqlClient.SqlCommand("delete from safemoves where serial=@codex", trans.Connection, trans)
                    CMD.Parameters.AddWithValue("@codex", SafeMoveSerial_)
                    If DeleteMasterRecord Then
                        CMD.ExecuteNonQuery()
                    End If
                    If ProcessLinkedRecords Then

                        ' A single batch removes rows in the listed tables whose safemove column
                        ' points at this move. All of them run in the same transaction.
                        Dim DelPartsTxt As New StringBuilder("delete from cmoves where safemove=@codex;" & _
                                                             "delete from expenses where safemove=@codex;")
                        With DelPartsTxt
                            .Append("delete from suppmoves where safemove=@codex;" & _
                                    "delete from stationmoves where safemove=@codex;" & _
                                    "delete from drawings where safemove=@codex;" & _
                                    "delete from income where safemove=@codex;")
                            .Append("delete from expmoves where safemove=@codex;" & _
                                    "delete from VehiclesExpenses where safemove=@codex;")
                            .Append("delete from TreeMoves where safemove=@codex;" & _
                                    "delete from imexpmoves where safemove=@codex;")
                        End With
                        CMD.CommandText = DelPartsTxt.ToString
                        CMD.ExecuteNonQuery()
                        ' Move-code-specific cleanup runs after the generic batch.
                        Select Case MoveCode
                            Case SystemEnums.EnumSafeMovesCodes.Exchange_Currency
                                ' Exchange_Currency moves that share this move's serial as their
                                ' groupkey are deleted as well. The movecode filter keeps other
                                ' moves that may carry the same groupkey.
                                CMD.CommandText = "delete from safemoves where groupkey=@codex" & " and movecode=" & SystemEnums.EnumSafeMovesCodes.Exchange_Currency
                                CMD.ExecuteNonQuery()
                            Case SystemEnums.EnumSafeMovesCodes.Loans_and_Cares_In, SystemEnums.EnumSafeMovesCodes.Loans_and_Cares_out
                                CMD.CommandText = "delete from loanmoves where safemove=@codex"
                                CMD.ExecuteNonQuery()
                        End Select
                        ' Bank moves for this move are deleted, while documents are only unlinked
                        ' by setting safemove to 0 and are kept.
                        CMD.CommandText = "delete from bankmoves where safemove=@codex;update documents set safemove=0 where safemove=@codex"
                        CMD.ExecuteNonQuery()
                        ' The loan parts go first, then the loan rows. The parts are found through
                        ' the loans' safemove, so reversing the order would leave no loan row to
                        ' match. The = subquery allows at most one payroll loan per safe move, and
                        ' more than one makes the statement fail, which goes to the Catch.
                        CMD.CommandText = "delete from payrollloanmovesparts where loan=(select serial from payrollloanmoves where safemove=@codex);delete from payrollloanmoves where safemove=@codex"
                        CMD.ExecuteNonQuery()
                        ' For Check_Gaba, the three statements are ordered so each still finds its
                        ' rows through acctranslinks with data1 'cash' and data2 'accounts
                        ' payable'. First, checks in status 2 go back to status 0 and their close
                        ' data is cleared. Second, chkmoves with guardin and guardout both 0 are
                        ' deleted. Last, the links themselves are removed, since deleting them
                        ' first would leave the first two statements matching nothing.
                        If MoveCode = SystemEnums.EnumSafeMovesCodes.Check_Gaba Then
                            Using check_CMD As New SqlClient.SqlCommand("update checks set status = 0,closetext='',closedate=0 where status=2 and serial in (select [check] from chkmoves where chkmoves.serial in (select t2serial from acctranslinks where t1name = 'safemoves' and t1serial = @t1serial and t2name='chkmoves' and data1='cash' and data2='accounts payable'))", trans.Connection, trans)
                                With check_CMD.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                check_CMD.ExecuteNonQuery()
                            End Using
                            Using check_CMD As New SqlClient.SqlCommand("delete from chkmoves where guardin=0 and guardout=0 and serial in (select t2serial from acctranslinks where t1name = 'safemoves' and t1serial=@t1serial and t2name='chkmoves' and data1='cash' and data2='accounts payable')", trans.Connection, trans)
                                With check_CMD.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                check_CMD.ExecuteNonQuery()
                            End Using
                            Using check_CMD As New SqlClient.SqlCommand("delete from acctranslinks where t1name='safemoves' and t1serial=@t1serial and t2name='chkmoves' and data1='cash' and data2='accounts payable'", trans.Connection, trans)
                                With check_CMD.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                check_CMD.ExecuteNonQuery()
                            End Using
                        End If
                        ' For Currency_Exchange_1, safemoves rows linked by cash-to-cash
                        ' acctranslinks are deleted in both directions. One statement covers the
                        ' rows whose link names this move as t2serial, the other the rows where it
                        ' is t1serial.
                        If MoveCode = SystemEnums.EnumSafeMovesCodes.Currency_Exchange_1 Then
                            Using SafeMoveDelete_CMD As New SqlClient.SqlCommand("Delete from safemoves where serial in (select t1serial from acctranslinks where t1name='safemoves' and t2name='safemoves' and data1='cash' and data2='cash' and t2serial=@tserial)", trans.Connection, trans)
                                With SafeMoveDelete_CMD.Parameters
                                    .AddWithValue("@tserial", SafeMoveSerial_)
                                End With
                                SafeMoveDelete_CMD.ExecuteNonQuery()
                            End Using
                            Using SafeMoveDelete_CMD As New SqlClient.SqlCommand("Delete from safemoves where serial in (select t2serial from acctranslinks where t1name='safemoves' and t2name='safemoves' and data1='cash' and data2='cash' and t1serial=@tserial)", trans.Connection, trans)
                                With SafeMoveDelete_CMD.Parameters
                                    .AddWithValue("@tserial", SafeMoveSerial_)
                                End With
                                SafeMoveDelete_CMD.ExecuteNonQuery()
                            End Using
                        End If
                        ' Follows the same three-step order as Check_Gaba, but matches links whose
                        ' data2 is 'accounts receivable'.
                        If MoveCode = SystemEnums.EnumSafeMovesCodes.Check_Bsta Then
                            Using Check_CMD As New SqlClient.SqlCommand("update checks set status=0, closetext='',closedate=0 where status=2 and serial in (select [check] from chkmoves where chkmoves.serial in (select t2serial from acctranslinks where t1name='safemoves' and t1serial=@t1serial and t2name='chkmoves' and data1='cash' and data2='accounts receivable' ))", trans.Connection, trans)
                                With Check_CMD.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                Check_CMD.ExecuteNonQuery()
                            End Using
                            Using Check_cmd As New SqlClient.SqlCommand("delete from chkmoves where guardin=0 and guardout=0 and serial in (select t2serial from acctranslinks where t1name='safemoves' and t1serial=@t1serial and t2name='chkmoves' and data1='cash' and data2='accounts receivable')", trans.Connection, trans)
                                With Check_cmd.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                Check_cmd.ExecuteNonQuery()
                            End Using
                            Using Check_cmd As New SqlClient.SqlCommand("delete from acctranslinks where t1name='safemoves' and t1serial=@t1serial and t2name='chkmoves' and data1='cash' and data2='accounts receivable'", trans.Connection, trans)
                                With Check_cmd.Parameters
                                    .AddWithValue("@t1serial", SafeMoveSerial_)
                                End With
                                Check_cmd.ExecuteNonQuery()
                            End Using
                        End If
                    End If
                End Using
                ' The audit entry goes into the same transaction, so it is committed or rolled
                ' back together with the deletes. ItemInfo was captured before anything was
                ' deleted.
                If DeleteReason_.Trim.Length > 0 Then
                    MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, SystemEnums.EnumEntityType.SafeMoves_Vouchers, SafeMoveSerial_, MC_SharedTranslation.MC_Translation.SecurityCommonText.VoucherDetailsBeforeDelete & ":" & Environment.NewLine & ItemInfo, MCUsersLogs_DAO.EnumActionCategory.Delete, ActionCategory, DeleteReason_, trans)
                End If
                ' Commits only a transaction this method began. A transaction passed in by the
                ' caller is left open for the caller to finish.
                If IsNothing(DBtrans_) Then
                    trans.Commit()
                    CN.Close()
                End If
                Return True
            Catch ex As Exception
                ' If the method owns the transaction, it rolls back, logs and returns False. If
                ' the transaction came from the caller, the exception is rethrown, so the caller
                ' can roll back its wider unit of work.
                If IsNothing(DBtrans_) Then
                    If Not IsNothing(trans) Then trans.Rollback()
                    LogError(ex.ToString & " :: MDLDelete.DeleteSafemove")
                    Return Nothing
                Else
                    Throw ex
                End If
            End Try
        End Using
    End Function
    ''' <summary>
    ''' A plain holder for one safemoves row, filled by GetSafeMoveRecordObj. The string fields
    ''' start as "" except PaidToPersonName and PaidToIDNo, which start as Nothing.
    ''' </summary>
    Public Class safemoveinfo
        Public movedate As Integer
        Public serial As Integer
        Public safe As Integer
        Public qtyin As Decimal
        Public qtyout As Decimal
        Public scode As Integer
        Public movetext As String = ""
        Public flag As String = ""
        Public movecode As SystemEnums.EnumSafeMovesCodes
        Public sidecode As Integer
        Public code As Integer
        Public check As Integer
        Public bankmove As Integer
        Public sidename As String = ""
        Public pos As Integer
        Public adjustment As Integer
        Public servernow As DateTime
        Public cc As Integer
        Public coin As Integer
        Public coinrate As Decimal
        Public groupkey As Integer
        Public Collector As Integer
        Public PaidToPersonName As String
        Public PaidToIDNo As String
    End Class
    ''' <summary>
    ''' If no row matches, the method returns a safemoveinfo with all fields left at their defaults,
    ''' serial included. If any step fails, it logs and returns Nothing. A NULL in any column that
    ''' is read makes the implicit conversion throw, which also leads to Nothing.
    ''' </summary>
    Public Function GetSafeMoveRecordObj(ByVal serial As Integer) As safemoveinfo
        Dim obj As New safemoveinfo
        Using CN As New SqlConnection(ConnStr)
            Using CMD As New SqlCommand("select * from [safemoves] where serial=@serial", CN)
                CMD.Parameters.AddWithValue("@serial", serial)
                Try
                    CN.Open()
                    Dim dr As SqlDataReader
                    dr = CMD.ExecuteReader
                    If dr.Read Then
                        ' The serial comes from the argument, not from the reader, because the row
                        ' was selected by that value.
                        obj.serial = serial
                        obj.movedate = dr(GetColumnName(EnumColumns.movedate))
                        obj.safe = dr(GetColumnName(EnumColumns.safe))
                        obj.qtyin = dr(GetColumnName(EnumColumns.qtyin))
                        obj.qtyout = dr(GetColumnName(EnumColumns.qtyout))
                        obj.scode = dr(GetColumnName(EnumColumns.scode))
                        obj.movetext = dr(GetColumnName(EnumColumns.movetext))
                        obj.flag = dr(GetColumnName(EnumColumns.flag))
                        obj.movecode = dr(GetColumnName(EnumColumns.movecode))
                        obj.sidecode = dr(GetColumnName(EnumColumns.sidecode))
                        obj.code = dr(GetColumnName(EnumColumns.code))
                        obj.check = dr(GetColumnName(EnumColumns.check))
                        obj.bankmove = dr(GetColumnName(EnumColumns.bankmove))
                        obj.sidename = dr(GetColumnName(EnumColumns.sidename))
                        obj.pos = dr(GetColumnName(EnumColumns.pos))
                        obj.adjustment = dr(GetColumnName(EnumColumns.adjustment))
                        obj.servernow = dr(GetColumnName(EnumColumns.servernow))
                        obj.cc = dr(GetColumnName(EnumColumns.cc))
                        obj.coin = dr(GetColumnName(EnumColumns.coin))
                        obj.coinrate = dr(GetColumnName(EnumColumns.coinrate))
                        obj.groupkey = dr(GetColumnName(EnumColumns.groupkey))
                        obj.Collector = dr(GetColumnName(EnumColumns.Collector))
                        obj.PaidToPersonName = dr(GetColumnName(EnumColumns.PaidToPersonName))
                        obj.PaidToIDNo = dr(GetColumnName(EnumColumns.PaidToIDNo))
                    End If
                    dr.Close()
                    dr = Nothing
                    CN.Close()
                Catch ex As Exception
                    LogError(ex.ToString & " :: @@safeaccount.GetSafeMoveRecordObj")
                    Return Nothing
                End Try
            End Using
        End Using
        Return obj
    End Function
#End Region

#Region " Safe cash "
    ''' <summary>
    ''' Builds one or two SELECT statements joined by ';' and fills them into a single DataSet,
    ''' which takes one table per statement in order. With both flags set, expenses is Table and the
    ''' tree moves are Table1. With only the second flag set, the tree moves become Table. Any error
    ''' is logged and returns Nothing.
    ''' </summary>
    Public Shared Function GetRelatedDebitMoves_CashInVoucher(ByVal _SafeMoveSerial As Integer, ByVal _GetExpensesTable As Boolean, ByVal _GetCreditosAndDebitorsTable As Boolean) As DataSet
        Dim cmdTxt As New StringBuilder("")
        Using CN As New SqlConnection(DB.ExposeDbCnString(1234))
            With cmdTxt
                If _GetExpensesTable Then
                    ' A separator is added only when an earlier SELECT is already in the text, so
                    ' the batch never starts with ';'.
                    If .ToString.Trim.Length > 0 Then .Append(";")
                    .Append("select etype,amount,movetext,cc,activity from expenses where safemove=@safemove")
                End If
                If _GetCreditosAndDebitorsTable Then
                    If .ToString.Trim.Length > 0 Then .Append(";")
                    ' Only rows with a non-zero debit are returned. movetxt is aliased to movetext
                    ' so both tables share that column name.
                    .Append("select tm.treeentity,tm.debit,tm.movetxt as movetext,t.flagtype from TreeMoves tm inner join TreeEntities t on t.serial=tm.TreeEntity where debit<>0 and safemove=@safemove")
                End If
            End With
            Try
                Using DA As New SqlClient.SqlDataAdapter(cmdTxt.ToString, CN)
                    DA.SelectCommand.Parameters.AddWithValue("@safemove", _SafeMoveSerial)
                    Dim ds As New DataSet("D")
                    DA.Fill(ds)
                    Return ds
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @GetRelatedDebitMoves_CashInVoucher")
                Return Nothing
            End Try
        End Using
    End Function
#End Region
#End Region

#Region " Shared Members "
    ''' <summary>
    ''' Works on the in-memory safes table, not on the database. It skips serial 0, sorts by name,
    ''' and adds a status filter unless ShowAll is asked for and a name filter when Name is not
    ''' blank. When RowNumber is enabled, only the zero-based positions from FromValue to ToValue in
    ''' the sorted view are kept.
    ''' </summary>
    Public Shared Function GetData_4_Web(ByVal Status As SystemEnums.EnumStatus, ByVal Name As String, ByVal RowNumber As SoftexDAO.RangeInfo) As DataTable
        Using DV As New DataView(OfflineStorageModule.GetSafesTbl, "serial<>0", "name", DataViewRowState.CurrentRows)
            If Status <> SystemEnums.EnumStatus.ShowAll Then
                DV.RowFilter &= " and status=" & Status
            End If
            If Name.Trim.Length > 0 Then
                ' The value is LIKE-escaped first and its quotes are then doubled, so the typed
                ' name is matched as literal text inside the filter expression.
                DV.RowFilter &= " and name like '%" & EscapeLikeValue(Name).Replace("'", "''") & "%'"
            End If
            If DV.Count > 0 AndAlso Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
                ' Rows are removed from the end backwards, so deleting one does not shift the
                ' positions of rows not yet checked. For example, with 10 rows, FromValue 2 and
                ' ToValue 4, positions 9 to 5 and 1 to 0 are deleted and 3 rows remain.
                For i As Integer = DV.Count - 1 To 0 Step -1
                    If i > RowNumber.ToValue Or i < RowNumber.FromValue Then DV.Delete(i)
                Next
            End If
            Return DV.ToTable
        End Using
    End Function
    ''' <summary>
    ''' Maps each EnumColumns value to its column name. The Collector value maps to lowercase
    ''' "collector". Any value without its own case falls back to the enum member's name.
    ''' </summary>
    Private Function GetColumnName(ByVal Col As SafeAccount.EnumColumns) As String
        Select Case Col
            Case SafeAccount.EnumColumns.movedate
                Return "movedate"
            Case SafeAccount.EnumColumns.serial
                Return "serial"
            Case SafeAccount.EnumColumns.safe
                Return "safe"
            Case SafeAccount.EnumColumns.qtyin
                Return "qtyin"
            Case SafeAccount.EnumColumns.qtyout
                Return "qtyout"
            Case SafeAccount.EnumColumns.scode
                Return "scode"
            Case SafeAccount.EnumColumns.movetext
                Return "movetext"
            Case SafeAccount.EnumColumns.flag
                Return "flag"
            Case SafeAccount.EnumColumns.movecode
                Return "movecode"
            Case SafeAccount.EnumColumns.sidecode
                Return "sidecode"
            Case SafeAccount.EnumColumns.code
                Return "code"
            Case SafeAccount.EnumColumns.check
                Return "check"
            Case SafeAccount.EnumColumns.bankmove
                Return "bankmove"
            Case SafeAccount.EnumColumns.sidename
                Return "sidename"
            Case SafeAccount.EnumColumns.pos
                Return "pos"
            Case SafeAccount.EnumColumns.adjustment
                Return "adjustment"
            Case SafeAccount.EnumColumns.servernow
                Return "servernow"
            Case SafeAccount.EnumColumns.cc
                Return "cc"
            Case SafeAccount.EnumColumns.coin
                Return "coin"
            Case SafeAccount.EnumColumns.coinrate
                Return "coinrate"
            Case SafeAccount.EnumColumns.groupkey
                Return "groupkey"
            Case SafeAccount.EnumColumns.Collector
                Return "collector"
            Case SafeAccount.EnumColumns.PaidToPersonName
                Return "PaidToPersonName"
            Case SafeAccount.EnumColumns.PaidToIDNo
                Return "PaidToIDNo"
            Case Else
                Return Col.ToString
        End Select
    End Function

#Region " Coins Balances Report "
    ''' <summary>
    ''' Returns one row per coin with the safe's balance in that coin. Each move's net amount is
    ''' divided by its own coinrate, and rows with a coinrate of 0 are left out, so the division
    ''' never fails. For example, moves of in 350 at rate 3.5 and out 70 at rate 3.5 give 100 - 20 =
    ''' 80. On error the method logs and returns Nothing.
    ''' </summary>
    Public Function GetAllCoinsBalancesReport(ByVal BalanceFieldName As String) As DataTable
        Using CN As New SqlConnection(Me.ConnStr)
            Try
                ' The caller's column name goes inside [ ], and any ] in it is doubled, so the
                ' whole name stays one bracketed identifier.
                Using CMD As New SqlCommand("select sum((qtyin-qtyout)/coinrate) as [" & BalanceFieldName.Replace("]", "]]") & "],coin from safemoves where coinrate<>0 and safe=@safe group by coin", CN)
                    CMD.Parameters.AddWithValue("@safe", Me.Serial)
                    Using DA As New SqlClient.SqlDataAdapter(CMD)
                        Dim dt As New DataTable("d")
                        DA.Fill(dt)
                        Return dt
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
    End Function
#End Region
#End Region

#Region " IDisposable Support "
    ''' <summary>
    ''' Set once Dispose(Boolean) has run. Instance members keep no connection open between calls,
    ''' because each one opens and disposes its own.
    ''' </summary>
    Private disposedValue As Boolean = False

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region

End Class
