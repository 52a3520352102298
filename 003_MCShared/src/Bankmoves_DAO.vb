' Reads and writes rows of the bankmoves table over SqlClient, with EnumColumns naming each column
' and GetColumnName giving its SQL name. GetDataTable turns Criteria and SortColumn lists, through
' Getfilters and GetSortQuery, into one SELECT, and GetListDataObj and ToString_Details map its
' rows onto bankmoveInfo objects. SaveData, UpdateDataTable, the delete methods and the column
' property setters either open their own connection or join a caller's SqlTransaction and run on
' that transaction's connection. DeleteBankMoveVoucher also clears linked rows in other tables and
' resets check status, all inside one transaction. LoadItem and every column property share one
' cached record, DataObj.
Imports System
Imports System.Data.SqlClient
Imports System.Collections.Generic
Imports System.Text
Imports System.Text.RegularExpressions
Imports SoftexEngine

''' <summary>
''' Each instance takes a connection string and a database name and opens a connection for each call
''' rather than holding one. The only state kept between calls is the cached DataObj, which Dispose
''' releases. DeleteBankMoveVoucher creates a second instance inside a Using block just to read the
''' row before it deletes it.
''' </summary>
Public Class Bankmoves_DAO
    Inherits SoftexDAO
    Implements IDisposable

    ''' <summary>
    ''' Plain field holder for one bankmoves row. The string fields start as empty strings, so a
    ''' NULL column, or a column left out of a query, reads as an empty string rather than Nothing.
    ''' Numeric fields read as 0 and Servernow as the default Date. GetListDataObj fills only the
    ''' columns it was asked for, so every other field keeps these defaults.
    ''' </summary>
    Public Class bankmoveInfo
        Public Movedate As Integer
        Public Serial As Integer
        Public Movetext As String = ""
        Public Bank As Integer
        Public Qtyin As Decimal
        Public Qtyout As Decimal
        Public Safemove As Integer
        Public Guard As Integer
        Public Scode As Integer
        Public Movecode As Integer
        Public Check As Integer
        Public Sidecode As Integer
        Public Sidename As String = ""
        Public Movename As String = ""
        Public Adjustment As Integer
        Public Servernow As Date
        Public Cc As Integer
        Public Coin As Integer
        Public Coinrate As Decimal
        Public Groupkey As Integer
    End Class

    ''' <summary>
    ''' One WHERE condition, turned into SQL text by Getfilters. How KeyValue is read depends on
    ''' DataType: an Integer for Int, a List(Of Integer) for ListOfInteger, a RangeInfo for
    ''' RangeValues, and text for Txt. Any other type becomes a parameter. ConditionType writes "
    ''' and " or " or " before the condition. This includes the first condition, which follows the
    ''' fixed serial&lt;&gt;0 test. Position adds an opening or closing bracket, and ContainsType is
    ''' read only for Txt filters using Contains.
    ''' </summary>
    Public Class Criteria

        Public ColName As EnumColumns
        Public DataType As EnumDataType
        Public KeyValue As Object
        Public Operation As SoftexDAO.EnumOperation
        Public ConditionType As SoftexDAO.EnumCondition_And_Or
        Public Position As SoftexDAO.EnumConditionPosition
        Public ContainsType As SoftexDAO.EnumCondition_And_Or
        Public Sub New()
            ' Gives KeyValue a placeholder that is not Nothing. ColName, DataType, Operation and
            ' the other enum fields keep whatever members have the value 0 until the caller sets
            ' them.
            KeyValue = New Object
        End Sub
        ''' <summary>
        ''' With the defaults, the condition is joined by AND, has no bracket, and joins Contains
        ''' words with And. Example: New Criteria(EnumColumns.Bank, EnumDataType.Int, 3,
        ''' EnumOperation.Equal) gives an AND condition comparing [Bank] with the literal 3.
        ''' </summary>
        Public Sub New(ByVal Column As EnumColumns, ByVal DataType_ As EnumDataType, ByVal Value As Object, ByVal Operation_ As SoftexDAO.EnumOperation, _
        Optional ByVal CondType As SoftexDAO.EnumCondition_And_Or = EnumCondition_And_Or.And_, Optional ByVal ConditionPosition As SoftexDAO.EnumConditionPosition = EnumConditionPosition.NoBrackets, Optional ByVal ContainsSearchType As SoftexDAO.EnumCondition_And_Or = SoftexDAO.EnumCondition_And_Or.And_)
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
    ''' One ORDER BY entry for GetSortQuery. IsDesc True adds " desc" after the bracketed column
    ''' name, and False leaves the server's ascending default.
    ''' </summary>
    Public Class SortColumn
        Public Column As EnumColumns
        Public IsDesc As Boolean = False
        Public Sub New(ByVal Col As EnumColumns, Optional ByVal IsDescending As Boolean = False)
            Column = Col
            IsDesc = IsDescending
        End Sub
    End Class

    ''' <summary>
    ''' Result of DeleteItem. Error_ is 0, so the function's result variable reads as Error_ until a
    ''' successful delete sets Success.
    ''' </summary>
    Public Enum EnumDeleteBankmove
        [Error_] = 0
        Success = 1
    End Enum

    ''' <summary>
    ''' Each member maps to a bankmoves column through GetColumnName. GetDataTable also scans these
    ''' member names for "serial" when it needs a default ROW_NUMBER order, so removing or renaming
    ''' Serial changes paged ordering.
    ''' </summary>
    Public Enum EnumColumns
        Movedate
        Serial
        Movetext
        Bank
        Qtyin
        Qtyout
        Safemove
        Guard
        Scode
        Movecode
        [Check]
        Sidecode
        Sidename
        Movename
        Adjustment
        Servernow
        Cc
        Coin
        Coinrate
        Groupkey
        ''' <summary>
        ''' GetColumnName maps this member to an empty name, and Getfilters then writes no column at
        ''' all. A criterion can therefore carry just an operator, a value or a bracket.
        ''' </summary>
        NoColumnName
    End Enum

    ''' <summary>
    ''' The single cached record behind the column properties. Once it is set, getters for its
    ''' Serial stop reading the database.
    ''' </summary>
    Private DataObj As bankmoveInfo = Nothing

    ''' <summary>
    ''' Deletes a voucher and everything linked to it, and returns True on success or False after
    ''' logging and rolling back. With no DBTrans_ it opens its own connection and transaction and
    ''' commits them. With a caller's transaction it runs on that connection and leaves the commit
    ''' to the caller, but the catch block still rolls back Trans. The order matters: the row is
    ''' described and check data is read before anything is deleted, then the master row, the linked
    ''' tables, the move-code-specific partner rows and finally the log entry are handled.
    ''' </summary>
    Public Function DeleteBankMoveVoucher(ByVal Codex As Integer, ByVal DeleteMasterRecord_ As Boolean, ByVal Scode_ As Integer, Optional ByVal DBTrans_ As SqlClient.SqlTransaction = Nothing, Optional ByVal DeleteReason_ As String = "") As Boolean
        ' A zero serial is rejected before any connection is opened or any row is read.
        If Codex = 0 Then Return False

        ' con is always created, but it is opened only when no transaction is passed. With
        ' DBTrans_, all work runs on the transaction's connection, and this Using block disposes
        ' only the unused new connection.
        Using con As New SqlConnection(GetConStr)
            Dim NewTrans As Boolean = IsNothing(DBTrans_)
            Dim Trans As SqlClient.SqlTransaction = DBTrans_
            Dim con_ As SqlConnection = con
            If Not NewTrans Then con_ = DBTrans_.Connection
            Try
                ' Stays 0 unless the move is a check collection or deduction. A 0 here skips the
                ' check status reset further down.
                Dim BackupCheckSerial As Integer = 0
                Dim MoveCode As Integer
                Dim ReasonCode As Integer
                Dim MoveDetails As String = ""
                ' The description and reason come from a second instance on its own connection,
                ' outside Trans and before any delete, so the logged text describes the row as it
                ' stood. ToString_Details throws when the serial is not exactly one row, and the
                ' catch below turns that into False.
                Using BMOBJ As New Bankmoves_DAO(SharedFunctions.GetConStr, StartupRoutines.DB.GetDBName)
                    MoveDetails = BMOBJ.ToString_Details(Codex)
                    ' A zero Qtyin logs the Delete reason and any other value logs unClear. This
                    ' getter loads the row through LoadItem into BMOBJ's cache, because
                    ' ToString_Details does not fill that cache.
                    If BMOBJ.Qtyin(Codex) = 0 Then
                        ReasonCode = MCUsersLogs_DAO.EnumActionReason.Delete
                    Else
                        ReasonCode = MCUsersLogs_DAO.EnumActionReason.unClear
                    End If
                End Using
                ' Only a transaction started here is opened and begun. A caller's transaction is
                ' already open on its connection.
                If NewTrans Then
                    con_.Open()
                    Trans = con_.BeginTransaction()
                End If
                ' This one command, with its @serial parameter, is reused for the movecode read,
                ' the check read and both delete batches. Only the CommandText changes between
                ' them.
                Dim cmd As SqlClient.SqlCommand = New SqlClient.SqlCommand("select movecode from bankmoves where serial=@serial", con_, Trans)
                With cmd.Parameters
                    .AddWithValue("@serial", Codex)
                End With

                ' When no row has this serial, ExecuteScalar returns Nothing, which converts to 0
                ' in this Integer assignment. No Case below then matches, but the linked-table
                ' deletes still run.
                MoveCode = cmd.ExecuteScalar

                ' The check serial must be read before the master row is deleted, because
                ' afterwards the select would find no row.
                If MoveCode = CType(SystemEnums.EnumBankMovesCodes.CollectingChecksintoAccount, Integer) Or MoveCode = CType(SystemEnums.EnumBankMovesCodes.DeducingChecksFromAccount, Integer) Then
                    ' check is bracketed because CHECK is a T-SQL reserved word.
                    cmd.CommandText = "select [check] from bankmoves where serial=@serial"
                    BackupCheckSerial = cmd.ExecuteScalar
                End If

                ' With False, the bankmoves row itself stays, but its linked rows below are still
                ' deleted and any check status is still reset.
                If DeleteMasterRecord_ = True Then
                    cmd.CommandText = "delete from bankmoves where serial=@serial"
                    cmd.ExecuteNonQuery()
                End If
                ' One batch deletes, from seven tables, the rows whose bankmove column equals this
                ' serial. Either all run within Trans or the failure rolls them back.
                cmd.CommandText = "delete from suppmoves where bankmove=@serial;delete from cmoves where bankmove=@serial;delete from income where bankmove=@serial;delete from expenses where bankmove=@serial;delete from drawings where bankmove=@serial;delete from imexpmoves where bankmove=@serial;delete from treemoves where bankmove=@serial"
                cmd.ExecuteNonQuery()

                Select Case MoveCode
                    Case SystemEnums.EnumBankMovesCodes.Exchange_Currency
                        ' Currency exchange moves are paired by groupkey. Deleting serial 500 also
                        ' deletes every Exchange_Currency row whose groupkey is 500. The move code
                        ' is written into the SQL as its numeric value.
                        cmd = New SqlClient.SqlCommand("delete from bankmoves where groupkey=@serial and movecode=" & SystemEnums.EnumBankMovesCodes.Exchange_Currency, con_, Trans)
                        With cmd.Parameters
                            .AddWithValue("@serial", Codex)
                        End With
                        cmd.ExecuteNonQuery()
                    ' Bank transfers are linked through acctranslinks rows marked swift on both
                    ' sides. This first delete removes the t1 partners where this voucher is t2,
                    ' and the next removes the t2 partners where it is t1. The acctranslinks rows
                    ' themselves are not deleted here.
                    Case SystemEnums.EnumBankMovesCodes.BankTransfers
                        cmd = New SqlClient.SqlCommand("Delete from bankmoves " & _
                                                       "where serial in (select t1serial from acctranslinks where t1name='bankmoves' and t2name='bankmoves' and data1='swift' and data2='swift' and t2serial=@tserial)", con_, Trans)
                        With cmd.Parameters
                            .AddWithValue("@tserial", Codex)
                        End With
                        cmd.ExecuteNonQuery()
                        ' A fresh command replaces the previous one, so the @tserial parameter is
                        ' added again for it.
                        cmd = New SqlClient.SqlCommand("Delete from bankmoves " & _
                                "where serial in (select t2serial from acctranslinks where t1name='bankmoves' and t2name='bankmoves' and data1='swift' and data2='swift' and t1serial=@tserial)", con_, Trans)
                        With cmd.Parameters
                            .AddWithValue("@tserial", Codex)
                        End With
                        cmd.ExecuteNonQuery()
                    Case SystemEnums.EnumBankMovesCodes.CollectingChecksintoAccount
                        ' the deleted voucher is collecting checks into account
                        If BackupCheckSerial <> 0 Then
                            ' check status should be back as under collection
                            cmd = New SqlClient.SqlCommand("update checks set status=@status,closedate=0,closetext='' where serial=@serial", con_, Trans)
                            ' Besides restoring the status, this clears closedate to 0 and
                            ' closetext to an empty string, removing the closing data the
                            ' collection wrote.
                            With cmd.Parameters
                                .AddWithValue("@status", SystemEnums.EnumCheckStatus.Under_Collection_in_Bank)
                                .AddWithValue("@serial", BackupCheckSerial)
                            End With
                            cmd.ExecuteNonQuery()
                        End If
                    Case SystemEnums.EnumBankMovesCodes.DeducingChecksFromAccount
                        ' the deleted voucher is deducting checks from account
                        If BackupCheckSerial <> 0 Then
                            ' check status should be back as in safe
                            cmd = New SqlClient.SqlCommand("update checks set status=@status where serial=@serial", con_, Trans)
                            ' Unlike the collection case, only status is restored here. closedate
                            ' and closetext keep their values.
                            With cmd.Parameters
                                .AddWithValue("@status", SystemEnums.EnumCheckStatus.In_safe)
                                .AddWithValue("@serial", BackupCheckSerial)
                            End With
                            cmd.ExecuteNonQuery()
                        End If
                End Select

                ' The log row is written only for a reason that is not blank. It is written inside
                ' Trans, so a rollback also removes it, and its text is the translated prefix
                ' followed by the details captured before the delete.
                If DeleteReason_.Trim.Length > 0 Then
                    MCUsersLogs_DAO.AddMCUserLogInTrans_WithoutExceptionHandling(Scode_, SystemEnums.EnumEntityType.BankMoves_Vouchers, _
                                                                                 Codex, MC_SharedTranslation.MC_Translation.SecurityCommonText.VoucherDetailsBeforeDelete & ":" & Environment.NewLine & MoveDetails, _
                                                                                 MCUsersLogs_DAO.EnumActionCategory.Delete, ReasonCode, DeleteReason_, Trans)
                End If

                ' Only a transaction begun here is committed and closed here. With a caller's
                ' transaction, nothing is committed until the caller commits.
                If NewTrans Then
                    Trans.Commit()
                    con_.Close()
                End If
                Return True
            Catch ex As Exception
                LogError(ex, " :: @DeleteBankMoveVoucher.DeleteBankMoveVoucher")
                ' Trans is rolled back whether it was begun here or passed in. On a failure before
                ' BeginTransaction it is Nothing, so there is nothing to roll back.
                If Not IsNothing(Trans) Then Trans.Rollback()
                Return False
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Default property, so an instance indexed with a serial returns this text. It reads eleven
    ''' columns of that serial through GetListDataObj and builds multi-line text for the voucher
    ''' log, with labels from MC_Translation. The lookups for bank and user names use offline
    ''' tables, not the database.
    ''' </summary>
    Default Public ReadOnly Property ToString_Details(ByVal _BankMove_Serial As Integer) As String
        Get
            Dim RetStr As New StringBuilder("")
            With RetStr
                ' Only these columns are selected, so Safemove, Guard, Movecode and the other
                ' unselected fields of itmBM keep their defaults and must not be read below.
                Dim ColList As New List(Of EnumColumns)
                Dim CriList As New List(Of Criteria)

                With ColList
                    .Add(EnumColumns.Serial)
                    .Add(EnumColumns.Coin)
                    .Add(EnumColumns.Coinrate)
                    .Add(EnumColumns.Qtyin)
                    .Add(EnumColumns.Qtyout)
                    .Add(EnumColumns.Movedate)
                    .Add(EnumColumns.Movetext)
                    .Add(EnumColumns.Sidename)
                    .Add(EnumColumns.Bank)
                    .Add(EnumColumns.Scode)
                    .Add(EnumColumns.Servernow)
                End With

                With CriList
                    .Add(New Criteria(EnumColumns.Serial, EnumDataType.Int, _BankMove_Serial, SoftexDAO.EnumOperation.Equal))
                End With
                ' GetListDataObj filters on serial<>0 as well, so serial 0 always yields an empty
                ' list and the exception below.
                Dim RecList As List(Of bankmoveInfo) = GetListDataObj(ColList, CriList)
                Dim itmBM As bankmoveInfo
                ' Exactly one row is required. Zero rows, or more than one, raise the exception in
                ' the Else branch.
                If RecList.Count = 1 Then
                    itmBM = RecList.Item(0)
                    ' A non-zero Qtyin titles the text as an in voucher and a zero one as an out
                    ' voucher. A row with both amounts 0 is titled as out.
                    If itmBM.Qtyin <> 0 Then
                        .Append(MC_SharedTranslation.MC_Translation.BankVouchers.BankInVoucher_Name).Append(": ").Append(itmBM.Serial)
                    Else
                        .Append(MC_SharedTranslation.MC_Translation.BankVouchers.BankOutVoucher_Name).Append(": ").Append(itmBM.Serial)
                    End If
                    ' Movedate is stored as an Integer and goes through getdate before being shown
                    ' as a short date in the current culture.
                    .Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.DateField).Append(": ").Append(getdate(itmBM.Movedate).ToShortDateString)
                    ' The bank line has no label. It is the name field of the row in the offline
                    ' banks table whose serial equals itmBM.Bank.
                    .Append(Environment.NewLine).Append(Data_Handling_Modules.GetDataBySerial(itmBM.Bank, OfflineStorageModule.GetBanksTbl, "name"))
                    .Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Accountname).Append(": ").Append(itmBM.Sidename)
                    .Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Description).Append(": ").Append(itmBM.Movetext)
                    ' The amount is Qtyin + Qtyout, since one side is normally 0. Qtyin 0 and
                    ' Qtyout 1250.5 print as 1,250.50 under a culture that groups with commas.
                    .Append(Environment.NewLine).Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.Amount).Append(": ").Append((itmBM.Qtyin + itmBM.Qtyout).ToString("#,0.00"))
                    ' Coin 0 prints LocalCoinName and no rate line. Any other coin prints its name
                    ' plus the Coinrate line with two decimals.
                    If itmBM.Coin = 0 Then
                        .Append(" ").Append(LocalCoinName)
                    Else
                        .Append(" ").Append(GetCoinName(itmBM.Coin))
                        .Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.CoinRate).Append(": ").Append(itmBM.Coinrate.ToString("#,0.00"))
                    End If
                    ' The user name is appended right after the CreatedBy label, followed by
                    ' Servernow converted with the default Date-to-string rules.
                    .Append(Environment.NewLine).Append(Environment.NewLine).Append(MC_SharedTranslation.MC_Translation.Fields_Common_use.CreatedBy).Append(Data_Handling_Modules.GetDataBySerial(itmBM.Scode, OfflineStorageModule.GetsoftUsersTbl, "name")).Append(" | ").Append(itmBM.Servernow)
                    ' This label is a fixed English string and is not taken from the translation
                    ' tables.
                    .Append(Environment.NewLine).Append(Environment.NewLine).Append("Internal Code:").Append(itmBM.Serial)
                    itmBM = Nothing
                Else
                    ' The thrown message names the serial, so the log written by
                    ' DeleteBankMoveVoucher's catch identifies the voucher that could not be read.
                    Throw New Exception("Unable to Load BankMoveRecord with Serial: " & _BankMove_Serial & " @@ BankMoves_Dao.ToString_Details")
                End If
            End With
            Return RetStr.ToString
        End Get
    End Property

    ''' <summary>
    ''' Both values go to the SoftexDAO base constructor. Later calls read the connection string
    ''' through ConStr.
    ''' </summary>
    Public Sub New(ByVal _ConStr As String, ByVal _DBName As String)
        MyBase.New(_ConStr, _DBName)
    End Sub

    ''' <summary>
    ''' Reads the full row for Serial. When no row matches, it returns a bankmoveInfo whose Serial
    ''' is still 0 and whose fields are defaults, and on any exception it returns Nothing. With
    ''' UpdateInternalObj True, whatever is returned replaces DataObj, including Nothing or the
    ''' empty record. The empty record's Serial 0 never matches a non-zero serial, so the next
    ''' getter for it loads from the database again.
    ''' </summary>
    Public Function LoadItem(ByVal Serial As Integer, Optional ByVal UpdateInternalObj As Boolean = True) As bankmoveInfo
        Dim RetObj As New bankmoveInfo
        Using concnx As New SqlClient.SqlConnection(ConStr)
            ' The column name is bracketed and the serial is passed as a parameter, so only the
            ' value varies between calls.
            Using cmd As New SqlClient.SqlCommand("select * from [Bankmoves] where [" & GetColumnName(EnumColumns.Serial) & "]=@Serial", concnx)
                cmd.Parameters.AddWithValue("@Serial", Serial)
                Try
                    concnx.Open()
                    Dim r As SqlClient.SqlDataReader
                    r = cmd.ExecuteReader

                    If r.Read Then
                        ' Serial is taken from the argument, not the reader. It is set only when a
                        ' row was read, which is how the empty-result case keeps Serial 0.
                        RetObj.Serial = Serial

                        ' Each column is copied only when it is not NULL, so NULL columns keep the
                        ' bankmoveInfo defaults. The values are assigned through implicit
                        ' conversion to the field types.
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movedate))) Then RetObj.Movedate = r.Item(GetColumnName(EnumColumns.Movedate))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movetext))) Then RetObj.Movetext = r.Item(GetColumnName(EnumColumns.Movetext))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Bank))) Then RetObj.Bank = r.Item(GetColumnName(EnumColumns.Bank))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Qtyin))) Then RetObj.Qtyin = r.Item(GetColumnName(EnumColumns.Qtyin))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Qtyout))) Then RetObj.Qtyout = r.Item(GetColumnName(EnumColumns.Qtyout))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Safemove))) Then RetObj.Safemove = r.Item(GetColumnName(EnumColumns.Safemove))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Guard))) Then RetObj.Guard = r.Item(GetColumnName(EnumColumns.Guard))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Scode))) Then RetObj.Scode = r.Item(GetColumnName(EnumColumns.Scode))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movecode))) Then RetObj.Movecode = r.Item(GetColumnName(EnumColumns.Movecode))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Check))) Then RetObj.Check = r.Item(GetColumnName(EnumColumns.Check))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Sidecode))) Then RetObj.Sidecode = r.Item(GetColumnName(EnumColumns.Sidecode))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Sidename))) Then RetObj.Sidename = r.Item(GetColumnName(EnumColumns.Sidename))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Movename))) Then RetObj.Movename = r.Item(GetColumnName(EnumColumns.Movename))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Adjustment))) Then RetObj.Adjustment = r.Item(GetColumnName(EnumColumns.Adjustment))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Servernow))) Then RetObj.Servernow = r.Item(GetColumnName(EnumColumns.Servernow))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Cc))) Then RetObj.Cc = r.Item(GetColumnName(EnumColumns.Cc))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Coin))) Then RetObj.Coin = r.Item(GetColumnName(EnumColumns.Coin))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Coinrate))) Then RetObj.Coinrate = r.Item(GetColumnName(EnumColumns.Coinrate))
                        If Not IsDBNull(r.Item(GetColumnName(EnumColumns.Groupkey))) Then RetObj.Groupkey = r.Item(GetColumnName(EnumColumns.Groupkey))
                    End If
                    ' The reader is closed before the connection. When an exception skips these
                    ' lines, the Using blocks still close and dispose the connection and command.
                    r.Close()
                    r = Nothing
                    concnx.Close()
                Catch ex As Exception
                    LogError(ex, " :: Bankmoves.LoadItem")
                    RetObj = Nothing
                End Try
            End Using
        End Using
        If UpdateInternalObj Then DataObj = RetObj
        Return RetObj
    End Function
    ''' <summary>
    ''' Serial 0 inserts a new row and any other value updates that row. The returned SaveResult is
    ''' finished with the new or existing serial and Success, or with 0 and SavedBefore or Error_.
    ''' Servernow is neither inserted nor updated here. DBTrans is ByRef but is never reassigned.
    ''' </summary>
    Public Function SaveData(ByVal Serial As Integer _
                                , ByVal Movedate As Integer _
                                , ByVal Movetext As String _
                                , ByVal Bank As Integer _
                                , ByVal Qtyin As Decimal _
                                , ByVal Qtyout As Decimal _
                                , ByVal Safemove As Integer _
                                , ByVal Guard As Integer _
                                , ByVal Scode As Integer _
                                , ByVal Movecode As Integer _
                                , ByVal Check As Integer _
                                , ByVal Sidecode As Integer _
                                , ByVal Sidename As String _
                                , ByVal Movename As String _
                                , ByVal Adjustment As Integer _
                                , ByVal Cc As Integer _
                                , ByVal Coin As Integer _
                                , ByVal Coinrate As Decimal _
                                , ByVal Groupkey As Integer, Optional ByRef DBTrans As SqlClient.SqlTransaction = Nothing) As SaveResult
        Dim RetObj As New SaveResult
        Dim concnx As SqlClient.SqlConnection = Nothing

        ' IncludedInTrans decides ownership. A caller's connection is never opened, closed or
        ' disposed here, and a new connection always is.
        Dim IncludedInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            concnx = New SqlClient.SqlConnection(ConStr)
        Else
            concnx = DBTrans.Connection
            IncludedInTrans = True
        End If

        Dim sb_Str As New StringBuilder
        If Serial = 0 Then
            ' The insert ends with set @newcode=@@identity, so the generated serial comes back
            ' through the output parameter added below.
            sb_Str.Append("Insert Into Bankmoves ([").Append(GetColumnName(EnumColumns.Movedate)).Append("],[").Append(GetColumnName(EnumColumns.Movetext)).Append("],[").Append(GetColumnName(EnumColumns.Bank)).Append("],[").Append(GetColumnName(EnumColumns.Qtyin)).Append("],[").Append(GetColumnName(EnumColumns.Qtyout)).Append("],[").Append(GetColumnName(EnumColumns.Safemove)).Append("],[").Append(GetColumnName(EnumColumns.Guard)).Append("],[").Append(GetColumnName(EnumColumns.Scode)).Append("],[").Append(GetColumnName(EnumColumns.Movecode)).Append("],[").Append(GetColumnName(EnumColumns.Check)).Append("],[").Append(GetColumnName(EnumColumns.Sidecode)).Append("],[").Append(GetColumnName(EnumColumns.Sidename)).Append("],[").Append(GetColumnName(EnumColumns.Movename)).Append("],[").Append(GetColumnName(EnumColumns.Adjustment)).Append("],[").Append(GetColumnName(EnumColumns.Cc)).Append("],[").Append(GetColumnName(EnumColumns.Coin)).Append("],[").Append(GetColumnName(EnumColumns.Coinrate)).Append("],[").Append(GetColumnName(EnumColumns.Groupkey)).Append("]) Values (@Movedate,@Movetext,@Bank,@Qtyin,@Qtyout,@Safemove,@Guard,@Scode,@Movecode,@Check,@Sidecode,@Sidename,@Movename,@Adjustment,@Cc,@Coin,@Coinrate,@Groupkey) set @newcode=@@identity")
        Else
            ' The update writes the same eighteen columns as the insert, keyed on Serial. An
            ' update of a serial with no row still runs without error and returns Success.
            sb_Str.Append("UPDATE Bankmoves SET [").Append(GetColumnName(EnumColumns.Movedate)).Append("]= @Movedate,[").Append(GetColumnName(EnumColumns.Movetext)).Append("]= @Movetext,[").Append(GetColumnName(EnumColumns.Bank)).Append("]= @Bank,[").Append(GetColumnName(EnumColumns.Qtyin)).Append("]= @Qtyin,[").Append(GetColumnName(EnumColumns.Qtyout)).Append("]= @Qtyout,[").Append(GetColumnName(EnumColumns.Safemove)).Append("]= @Safemove,[").Append(GetColumnName(EnumColumns.Guard)).Append("]= @Guard,[").Append(GetColumnName(EnumColumns.Scode)).Append("]= @Scode,[").Append(GetColumnName(EnumColumns.Movecode)).Append("]= @Movecode,[").Append(GetColumnName(EnumColumns.Check)).Append("]= @Check,[").Append(GetColumnName(EnumColumns.Sidecode)).Append("]= @Sidecode,[").Append(GetColumnName(EnumColumns.Sidename)).Append("]= @Sidename,[").Append(GetColumnName(EnumColumns.Movename)).Append("]= @Movename,[").Append(GetColumnName(EnumColumns.Adjustment)).Append("]= @Adjustment,[").Append(GetColumnName(EnumColumns.Cc)).Append("]= @Cc,[").Append(GetColumnName(EnumColumns.Coin)).Append("]= @Coin,[").Append(GetColumnName(EnumColumns.Coinrate)).Append("]= @Coinrate,[").Append(GetColumnName(EnumColumns.Groupkey)).Append("]= @Groupkey where Serial=@Serial")
        End If

        Using cmd = New SqlClient.SqlCommand(sb_Str.ToString, concnx)
            sb_Str = Nothing
            cmd.CommandType = CommandType.Text

            With cmd.Parameters
                ' Parameter names are "@" plus GetColumnName, so they match the placeholders in
                ' both statements. @Serial is added for inserts too and simply goes unused there.
                .AddWithValue("@" & GetColumnName(EnumColumns.Serial), Serial)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movedate), Movedate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movetext), Movetext)
                .AddWithValue("@" & GetColumnName(EnumColumns.Bank), Bank)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qtyin), Qtyin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Qtyout), Qtyout)
                .AddWithValue("@" & GetColumnName(EnumColumns.Safemove), Safemove)
                .AddWithValue("@" & GetColumnName(EnumColumns.Guard), Guard)
                .AddWithValue("@" & GetColumnName(EnumColumns.Scode), Scode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movecode), Movecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Check), Check)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidecode), Sidecode)
                .AddWithValue("@" & GetColumnName(EnumColumns.Sidename), Sidename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Movename), Movename)
                .AddWithValue("@" & GetColumnName(EnumColumns.Adjustment), Adjustment)
                .AddWithValue("@" & GetColumnName(EnumColumns.Cc), Cc)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coin), Coin)
                .AddWithValue("@" & GetColumnName(EnumColumns.Coinrate), Coinrate)
                .AddWithValue("@" & GetColumnName(EnumColumns.Groupkey), Groupkey)
                ' @newcode is added for updates as well. It is read back only when Serial was 0.
                .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
            End With
            ' A command on a connection that holds a transaction must carry that transaction, or
            ' SqlClient refuses to run it.
            If IncludedInTrans Then cmd.Transaction = DBTrans
            Try
                If Not IncludedInTrans Then concnx.Open()
                cmd.ExecuteNonQuery()
                If Serial = 0 Then
                    ' After the insert, Serial takes the identity value, and that value is what
                    ' RetObj.Finish reports.
                    Serial = cmd.Parameters.Item("@newcode").Value
                End If
                If Not IncludedInTrans Then concnx.Close()
                RetObj.Finish(Serial, SoftexDAO.Result.Success, "")
            Catch ex As SqlClient.SqlException
                LogError(ex, " ::Bankmoves.SaveData")
                ' SqlException number 2601 is reported as SavedBefore, and every other SQL error
                ' as Error_. In both cases the serial reported is 0 and the exception is only
                ' logged, never rethrown, even inside a caller's transaction.
                If ex.Number = 2601 Then
                    RetObj.Finish(0, SoftexDAO.Result.SavedBefore, "")
                Else
                    RetObj.Finish(0, SoftexDAO.Result.Error_, "")
                End If
            Catch ex As Exception
                LogError(ex, " ::Bankmoves.SaveData")
                RetObj.Finish(0, SoftexDAO.Result.Error_, "")
            Finally
                ' Only a connection created here is disposed. A caller's transaction connection
                ' stays open for the caller.
                If Not IncludedInTrans Then concnx.Dispose()
            End Try
        End Using
        Return RetObj
    End Function
    ''' <summary>
    ''' Deletes one bankmoves row by serial, without touching linked tables. A serial with no row
    ''' still counts as Success. Outside a transaction, failures return Error_; inside one, they
    ''' throw.
    ''' </summary>
    Public Function DeleteItem(ByVal Serial As Integer, Optional ByRef DBTrans As SqlTransaction = Nothing) As EnumDeleteBankmove
        Dim RetObj As EnumDeleteBankmove
        Dim concnx As SqlConnection = Nothing
        Dim IncludedInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            concnx = New SqlConnection(ConStr)
        Else
            concnx = DBTrans.Connection
            IncludedInTrans = True
        End If
        ' The Using block disposes the command. The connection is disposed in Finally only when it
        ' was created here.
        Using com As New SqlCommand("DELETE FROM Bankmoves WHERE Serial=@Serial", concnx)
            com.CommandType = CommandType.Text
            With com.Parameters
                .AddWithValue("@Serial", Serial)
            End With
            Try
                If IncludedInTrans Then
                    com.Transaction = DBTrans
                Else
                    concnx.Open()
                End If
                com.ExecuteNonQuery()
                ' The connection is closed only when this method opened it. The transaction's
                ' connection stays open.
                If Not IncludedInTrans Then concnx.Close()
                RetObj = EnumDeleteBankmove.Success
            Catch ex As Exception
                LogError(ex, " ::Bankmoves.DeleteItem")
                ' Inside a caller's transaction, the failure is raised as a new bare Exception so
                ' the caller's batch stops. The original exception is only logged here.
                If IncludedInTrans Then Throw New Exception
                RetObj = EnumDeleteBankmove.Error_
            Finally
                If Not IncludedInTrans Then concnx.Dispose()
            End Try
        End Using
        Return RetObj
    End Function
    ''' <summary>
    ''' Deletes every listed serial in one transaction, through DeleteItem. If any delete fails,
    ''' none of them stays. An empty list runs no delete, commits and returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Serials As List(Of Integer), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetObj As Boolean = False
        Dim concnx As SqlConnection = Nothing
        Dim IncludedInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            concnx = New SqlConnection(ConStr)
        Else
            concnx = DBTrans.Connection
            IncludedInTrans = True
        End If

        Try
            If Not IncludedInTrans Then
                concnx.Open()
                ' DBTrans is ByRef, so when the caller passed none, the caller's variable holds the
                ' transaction opened here during the call. It is set back to Nothing once committed
                ' or rolled back.
                DBTrans = concnx.BeginTransaction
            End If
            Dim SerialItem As Integer
            For Each SerialItem In Serials
                ' Inside a transaction, DeleteItem throws rather than returning Error_. This check
                ' is a second guard that also aborts the loop.
                If DeleteItem(SerialItem, DBTrans) <> EnumDeleteBankmove.Success Then
                    Throw New Exception
                End If
            Next
            ' Only a transaction begun here is committed here. A caller's transaction stays open
            ' and uncommitted.
            If Not IncludedInTrans Then
                DBTrans.Commit()
                DBTrans = Nothing
                concnx.Close()
            End If
            RetObj = True
        Catch ex As Exception
            LogError(ex, " ::Bankmoves.DeleteSomeItems")
            RetObj = False
            ' With a caller's transaction, a new exception is raised and no rollback happens here,
            ' so rolling back is left to the caller.
            If IncludedInTrans Then Throw New Exception
            ' A failure before BeginTransaction leaves DBTrans Nothing, so the Rollback is skipped
            ' and only the connection is disposed.
            If Not IsNothing(DBTrans) Then DBTrans.Rollback()
            DBTrans = Nothing
            concnx.Dispose()
        End Try
        Return RetObj
    End Function
    ''' <summary>
    ''' Collects the serials that match Filters, then deletes them through the serial-list overload,
    ''' inside the caller's transaction when one is given. No matching rows means an empty list,
    ''' which returns True.
    ''' </summary>
    Public Function DeleteSomeItems(ByVal Filters As List(Of Criteria), Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean
        Dim RetObj As Boolean = False
        Dim Cols As New List(Of EnumColumns)
        Cols.Add(EnumColumns.Serial)
        Dim Serials As New List(Of Integer)
        Dim row As DataRow
        ' The skipped positional arguments are RowNumber, ResultsCount, SortColumns, RandomResults
        ' and GroupBy. The query therefore returns the Serial column only, with no paging, no
        ' limit and no order.
        Dim Ds As DataSet = GetDataTable(Cols, Filters, , , , , , DBTrans)
        ' GetDataTable returns a DataSet with no tables when its query fails outside a
        ' transaction, and that case returns False here without deleting anything.
        If Ds.Tables.Count = 0 Then Return False
        For Each row In Ds.Tables(0).Rows
            Serials.Add(row.Item(GetColumnName(EnumColumns.Serial)))
        Next
        If DeleteSomeItems(Serials, DBTrans) = True Then
            RetObj = True
        End If
        Return RetObj
    End Function
    ''' <summary>
    ''' Builds one SELECT over bankmoves. Without paging it returns a single table, d0. With
    ''' RowNumber enabled it returns d0 holding the page and d1 holding the total row count. Text,
    ''' range and other filters become parameters; Int and list values are written into the SQL text.
    ''' </summary>
    Public Function GetDataTable(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria), Optional ByVal RowNumber As RangeInfo = Nothing _
                    , Optional ByVal ResultsCount As Integer = 0, Optional ByVal SortColumns As List(Of SortColumn) = Nothing _
                    , Optional ByVal RandomResults As Boolean = False, Optional ByVal GroupBy As List(Of EnumColumns) = Nothing _
                    , Optional ByRef DBTrans As SqlTransaction = Nothing) As DataSet

        ' countcols is reused, first for the enum name scan and then to rename the result tables.
        Dim countcols As Integer
        Dim Col As EnumColumns
        Dim sb_Query As New StringBuilder
        Dim PList As New List(Of SqlParameter)
        Dim GetTotalRowNo As Boolean
        Dim SortQestionNeeded As Boolean
        Dim ColGrp As EnumColumns
        Dim g As String
        '=============== Get The Total Row No. ========================
        GetTotalRowNo = False
        ' Paging needs both a RowNumber object and Enable set. Otherwise RowNumber is ignored
        ' entirely.
        If Not IsNothing(RowNumber) AndAlso RowNumber.Enable = True Then GetTotalRowNo = True
        '===============================================================

        With sb_Query
            ' The paged form wraps the query in a CTE named tbl so that the page and the count can
            ' both be selected from it. The plain form selects directly.
            If GetTotalRowNo = True Then
                .Append("with tbl as (select ")
            Else
                .Append("select ")
                ' Without paging, ResultsCount becomes TOP on this select. With paging, it is
                ' applied to the outer page select further down.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount).Append(" ")
            End If

            ' Every column is written with a trailing comma. The paged path uses that comma before
            ' Row_number, and the plain path removes it after the loop.
            For Each Col In Cols
                .Append("[").Append(GetColumnName(Col)).Append("],")
            Next
            If GetTotalRowNo = True Then
                .Append("Row_number() over ( order by ")

                SortQestionNeeded = True
                If Not IsNothing(SortColumns) Then
                    If SortColumns.Count > 0 Then
                        ' GetSortQuery returns text starting with " order by ", and Substring
                        ' strips that prefix so that only the column list goes inside over().
                        ' Example: Movedate descending then Serial gives [Movedate] desc,[Serial],
                        ' followed by ,newid() when RandomResults is True.
                        .Append(GetSortQuery(SortColumns, RandomResults).Substring(" order by ".Length))
                    Else
                        SortQestionNeeded = False
                    End If
                Else
                    SortQestionNeeded = False
                End If
                ' Without sort columns the numbering follows serial, since the enum names include
                ' Serial, unless a group by leaves serial out.
                If SortQestionNeeded = False Then
                    Dim TableColumns() As String = [Enum].GetNames(GetType(EnumColumns))
                    For countcols = 0 To TableColumns.Length - 1
                        If TableColumns(countcols).ToLower = "serial" AndAlso (IsNothing(GroupBy) OrElse GroupBy.Count = 0 OrElse GroupBy.Contains(EnumColumns.Serial)) Then
                            .Append("serial")
                            SortQestionNeeded = True
                            Exit For
                        End If
                    Next
                    If SortQestionNeeded = False Then
                        ' With grouping that leaves serial out, the row numbers follow the first
                        ' selected column, written without brackets. An empty Cols list makes
                        ' Cols.Item(0) throw here, outside any Try.
                        .Append(GetColumnName(Cols.Item(0)))
                    End If
                End If

                ' The alias RowNumber is what the outer select filters and orders on.
                .Append(") as 'RowNumber'")
            Else
                ' Drops the trailing comma of the last column.
                .Remove(.Length - 1, 1)
            End If

            ' The fixed serial<>0 test means every filter can start with its " and " or " or ".
            ' AND binds tighter than OR, so serial<>0 and A or B is read as (serial<>0 and A) or B
            ' unless brackets are used.
            .Append(" From [bankmoves] where ").Append(GetColumnName(EnumColumns.Serial)).Append("<>0 ")

            ' Getfilters adds to PList the parameters its text refers to. Both lists must reach
            ' the same command.
            .Append(Getfilters(Filters, PList))

            ' The GROUP BY names are written bare, without brackets. Every selected column must
            ' then be grouped, as the server requires.
            If Not IsNothing(GroupBy) AndAlso GroupBy.Count > 0 Then
                .Append(" Group by ")
                For Each ColGrp In GroupBy
                    .Append(GetColumnName(ColGrp)).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            If GetTotalRowNo = False Then
                ' GetSortQuery returns an empty string when there are no sort columns and
                ' RandomResults is False, so no ORDER BY is added.
                .Append(GetSortQuery(SortColumns, RandomResults))
            Else
                .Append(")select ")
                ' g holds the whole CTE up to and including "select ", so the count statement can
                ' repeat it exactly. Example: with tbl as (select [Serial],Row_number() over (
                ' order by serial) as 'RowNumber' From [bankmoves] where Serial<>0 ) select * from
                ' tbl where RowNumber between 1 and 20 order by RowNumber;with tbl as (...)select
                ' count(*) as RowsCount from tbl.
                g = sb_Query.ToString
                ' TOP limits the page select only. It is added after g was taken, so the count
                ' statement still counts every row.
                If ResultsCount > 0 Then .Append(" top ").Append(ResultsCount)
                .Append(" * from tbl")
                ' Always True here, because this branch is entered only when Enable is True. The
                ' bounds are inclusive, so From 21 and To 40 return the second page of 20 rows.
                If RowNumber.Enable Then
                    .Append(" where RowNumber between ").Append(CType(RowNumber.FromValue, Integer)).Append(" and ").Append(CType(RowNumber.ToValue, Integer))
                End If
                .Append(" order by RowNumber")
                ' Both statements run in one command and share the parameters from Getfilters. The
                ' count query fills the second table, d1.
                .Append(";").Append(g).Append(" count(*) as RowsCount from tbl")
                g = Nothing
            End If

        End With
        ' The DataSet is named D, and its tables are renamed d0 and d1 after the fill.
        Dim Ret As New DataSet("D")
        Dim concnx As SqlConnection = Nothing
        ' There is no Open or Close here, because SqlDataAdapter.Fill opens a closed connection
        ' and closes it again. A transaction's connection is already open and is left open.
        If IsNothing(DBTrans) Then
            concnx = New SqlConnection(ConStr)
        Else
            concnx = DBTrans.Connection
        End If

        Using cmd As New SqlCommand(sb_Query.ToString, concnx)
            sb_Query = Nothing
            ' The parameters built by Getfilters are moved onto the command. The list is then
            ' cleared, since a SqlParameter can belong to only one command's collection.
            If PList.Count > 0 Then
                Dim par As SqlParameter
                For Each par In PList
                    cmd.Parameters.Add(par)
                Next
                PList.Clear()
            End If
            PList = Nothing
            If Not IsNothing(DBTrans) Then cmd.Transaction = DBTrans
            Using da As New SqlDataAdapter(cmd)
                Try
                    da.Fill(Ret)
                    ' Table names follow the order of the result sets: d0 for the data and, when
                    ' paging, d1 for the row count.
                    For countcols = 0 To Ret.Tables.Count - 1
                        Ret.Tables(countcols).TableName = "d" & CStr(countcols)
                    Next
                Catch ex As Exception
                    ' Outside a transaction, the error is only logged and the DataSet is returned,
                    ' possibly with no tables. Inside one, a new exception carrying the full
                    ' original text is raised instead.
                    LogError(ex, " ::Bankmoves.GetDataTable")
                    If Not IsNothing(DBTrans) Then Throw New Exception(ex.ToString)
                End Try
            End Using
        End Using
        Return Ret
    End Function
    ''' <summary>
    ''' Writes added, modified and deleted rows in one transaction and skips unchanged rows. Columns
    ''' lists the columns written, PrimaryColumn identifies rows for update, and deleted rows are
    ''' removed by their Serial. Row states are not accepted afterwards, so the table still shows
    ''' its changes.
    ''' </summary>
    Public Function UpdateDataTable(ByRef Tablex As DataTable, ByVal Columns As List(Of EnumColumns), ByVal PrimaryColumn As EnumColumns, Optional ByRef DBTrans As SqlTransaction = Nothing) As Boolean

        Dim Col As EnumColumns
        ' The insert and update texts are built once and reused for every row. Example: Columns
        ' Movedate and Bank with PrimaryColumn Serial give Insert Into Bankmoves
        ' ([Movedate],[Bank]) values (@Movedate,@Bank); set @newcode=@@identity and Update
        ' Bankmoves set [Movedate]=@Movedate,[Bank]=@Bank where Serial=@Serial.
        Dim sb_Query As New StringBuilder("Insert Into Bankmoves (")
        Dim RetObj As Boolean
        Dim sb_Query_Update As New StringBuilder("Update Bankmoves set ")
        Dim sb_Params_val As New StringBuilder
        For Each Col In Columns
            sb_Query.Append("[").Append(GetColumnName(Col)).Append("]").Append(",")
            If sb_Params_val.Length <> 0 Then sb_Params_val.Append(",")
            sb_Params_val.Append("@").Append(GetColumnName(Col))
            sb_Query_Update.Append("[").Append(GetColumnName(Col)).Append("]=@").Append(GetColumnName(Col)).Append(",")
        Next
        sb_Query.Remove(sb_Query.Length - 1, 1)
        sb_Query.Append(") values (").Append(sb_Params_val.ToString).Append("); set @newcode=@@identity")
        sb_Params_val = Nothing
        sb_Query_Update.Remove(sb_Query_Update.Length - 1, 1)
        ' The where column comes from PrimaryColumn, and its parameter is added separately for
        ' modified rows only.
        sb_Query_Update.Append(" where ").Append(GetColumnName(PrimaryColumn)).Append("=@").Append(GetColumnName(PrimaryColumn))
        Dim concnx As SqlConnection = Nothing
        Dim IncludedInTrans As Boolean = False
        If IsNothing(DBTrans) Then
            concnx = New SqlConnection(ConStr)
        Else
            concnx = DBTrans.Connection
            IncludedInTrans = True
        End If
        Using cmd = New SqlCommand("", concnx)
            Try
                ' Without a caller's transaction, one is begun here and placed in the ByRef
                ' DBTrans, so the caller's variable points to it until it is committed or rolled
                ' back.
                If Not IncludedInTrans Then
                    concnx.Open()
                    DBTrans = concnx.BeginTransaction
                End If
                ' The transaction is attached once. The command is then reused with a new
                ' CommandText and new parameters for each row.
                cmd.Transaction = DBTrans
                Dim row As DataRow
                ' Rows in the Unchanged or Detached state fall through the Select Case and are
                ' skipped.
                For Each row In Tablex.Rows
                    Select Case row.RowState
                        Case DataRowState.Added, DataRowState.Modified
                            If row.RowState = DataRowState.Added Then
                                cmd.CommandText = sb_Query.ToString
                            Else
                                cmd.CommandText = sb_Query_Update.ToString
                            End If
                            With cmd.Parameters
                                ' The parameters from the previous row are cleared first, since
                                ' each row brings its own values under the same names.
                                .Clear()
                                For Each Col In Columns
                                    ' Values come from each row's current version, and a NULL cell
                                    ' is passed as DBNull.
                                    .AddWithValue("@" & GetColumnName(Col), row.Item(GetColumnName(Col)))
                                Next

                                If row.RowState = DataRowState.Added Then
                                    .Add("@newcode", SqlDbType.Int).Direction = ParameterDirection.Output
                                Else
                                    .AddWithValue("@" & GetColumnName(PrimaryColumn), row.Item(GetColumnName(PrimaryColumn)))
                                End If

                            End With
                            cmd.ExecuteNonQuery()
                            ' The new identity is written into the row's Serial column, so the
                            ' DataTable must have a Serial column even when Columns does not list
                            ' it.
                            If row.RowState = DataRowState.Added Then row.Item(GetColumnName(EnumColumns.Serial)) = cmd.Parameters.Item("@newcode").Value
                        Case DataRowState.Deleted
                            ' A deleted row only exposes its Original version, so its Serial is read
                            ' from there, whatever PrimaryColumn is. Inside the transaction
                            ' DeleteItem throws on failure, which aborts the whole batch.
                            DeleteItem(row.Item(GetColumnName(EnumColumns.Serial), DataRowVersion.Original), DBTrans)
                    End Select
                Next
                ' Commits only a transaction begun here. A caller's transaction stays open, and so
                ' do the row states.
                If Not IncludedInTrans Then
                    DBTrans.Commit()
                    DBTrans = Nothing
                    concnx.Close()
                End If
                RetObj = True
            Catch ex As Exception
                LogError(ex, " ::Bankmoves.UpdateDataTable")
                RetObj = False
                ' With a caller's transaction, a new bare exception is raised and the rollback is
                ' left to the caller. Otherwise the rollback happens here.
                If IncludedInTrans Then Throw New Exception
                If Not IsNothing(DBTrans) Then DBTrans.Rollback()
                DBTrans = Nothing
                concnx.Dispose()
            End Try
        End Using
        Return RetObj
    End Function

    ''' <summary>
    ''' Runs GetDataTable without randomness or a transaction and maps each row of its first table
    ''' onto a new bankmoveInfo. Only the fields listed in Cols are filled. With paging, only the
    ''' page in d0 is mapped and the row count in d1 is ignored. Any exception, including a failed
    ''' query that leaves no tables, makes it return Nothing instead of a list.
    ''' </summary>
    Public Function GetListDataObj(ByVal Cols As List(Of EnumColumns), ByVal Filters As List(Of Criteria) _
                                            , Optional ByVal RowNumber As SoftexDAO.RangeInfo = Nothing _
                                            , Optional ByVal ResultsCount As Integer = 0 _
                                            , Optional ByVal SortColumns As List(Of SortColumn) = Nothing _
                                            , Optional ByVal GroupBy As List(Of EnumColumns) = Nothing) As List(Of bankmoveInfo)

        Dim ItmCol As EnumColumns
        Dim RetObj As New List(Of bankmoveInfo)
        Try
            For Each MyRow As DataRow In GetDataTable(Cols _
                                          , Filters, RowNumber _
                                          , ResultsCount _
                                          , SortColumns _
                                          , False _
                                          , GroupBy).Tables(0).Rows
                Dim Obj As bankmoveInfo = New bankmoveInfo
                ' Only the columns that were selected are read. Reading any other column would
                ' fail, because it is not in the DataTable.
                For Each ItmCol In Cols

                    ' The fields are assigned through implicit conversion from each cell.
                    ' NoColumnName has no Case and is skipped without error.
                    Select Case ItmCol
                        Case EnumColumns.Movedate
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Movedate = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Serial
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Serial = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Movetext
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Movetext = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Bank
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Bank = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Qtyin
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Qtyin = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Qtyout
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Qtyout = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Safemove
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Safemove = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Guard
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Guard = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Scode
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Scode = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Movecode
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Movecode = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Check
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Check = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Sidecode
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Sidecode = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Sidename
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Sidename = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Movename
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Movename = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Adjustment
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Adjustment = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Servernow
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Servernow = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Cc
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Cc = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Coin
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Coin = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Coinrate
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Coinrate = MyRow.Item(GetColumnName(ItmCol))
                            End If
                        Case EnumColumns.Groupkey
                            If Not IsDBNull(MyRow.Item(GetColumnName(ItmCol))) Then
                                Obj.Groupkey = MyRow.Item(GetColumnName(ItmCol))
                            End If
                    End Select

                Next
                ' Rows are added in the order the query returned them, which follows SortColumns,
                ' RowNumber or the server's own order.
                RetObj.Add(Obj)
            Next
        Catch ex As Exception
            LogError(ex, " :: Bankmoves.GetListDataObj")
            ' Returning Nothing rather than an empty list lets callers tell a failed query apart
            ' from no matches. ToString_Details does not make that distinction before reading
            ' Count.
            RetObj = Nothing
        End Try
        Return RetObj
    End Function
    ''' <summary>
    ''' Builds a bankmoveInfo from arguments without touching the database. Movedate comes before
    ''' Serial here, while SaveData takes Serial first, so positional calls to the two do not line
    ''' up.
    ''' </summary>
    Public Function GetObject(ByVal Movedate As Integer _
                                , ByVal Serial As Integer _
                                , ByVal Movetext As String _
                                , ByVal Bank As Integer _
                                , ByVal Qtyin As Decimal _
                                , ByVal Qtyout As Decimal _
                                , ByVal Safemove As Integer _
                                , ByVal Guard As Integer _
                                , ByVal Scode As Integer _
                                , ByVal Movecode As Integer _
                                , ByVal Check As Integer _
                                , ByVal Sidecode As Integer _
                                , ByVal Sidename As String _
                                , ByVal Movename As String _
                                , ByVal Adjustment As Integer _
                                , ByVal Servernow As Date _
                                , ByVal Cc As Integer _
                                , ByVal Coin As Integer _
                                , ByVal Coinrate As Decimal _
                                , ByVal Groupkey As Integer) As bankmoveInfo
        Dim RetObj_ As New bankmoveInfo
        With RetObj_
            .Movedate = Movedate
            .Serial = Serial
            .Movetext = Movetext
            .Bank = Bank
            .Qtyin = Qtyin
            .Qtyout = Qtyout
            .Safemove = Safemove
            .Guard = Guard
            .Scode = Scode
            .Movecode = Movecode
            .Check = Check
            .Sidecode = Sidecode
            .Sidename = Sidename
            .Movename = Movename
            .Adjustment = Adjustment
            .Servernow = Servernow
            .Cc = Cc
            .Coin = Coin
            .Coinrate = Coinrate
            .Groupkey = Groupkey
        End With
        Return RetObj_
    End Function
    ''' <summary>
    ''' The returned names serve three purposes: bracketed SQL identifiers, parameter names after
    ''' "@", and DataRow column keys. Changing one mapping changes all three. Every member maps to
    ''' its own name except NoColumnName, which gives an empty string.
    ''' </summary>
    Public Function GetColumnName(ByVal Col As EnumColumns) As String
        Select Case Col
            Case EnumColumns.Movedate
                Return "Movedate"
            Case EnumColumns.Serial
                Return "Serial"
            Case EnumColumns.Movetext
                Return "Movetext"
            Case EnumColumns.Bank
                Return "Bank"
            Case EnumColumns.Qtyin
                Return "Qtyin"
            Case EnumColumns.Qtyout
                Return "Qtyout"
            Case EnumColumns.Safemove
                Return "Safemove"
            Case EnumColumns.Guard
                Return "Guard"
            Case EnumColumns.Scode
                Return "Scode"
            Case EnumColumns.Movecode
                Return "Movecode"
            Case EnumColumns.Check
                Return "Check"
            Case EnumColumns.Sidecode
                Return "Sidecode"
            Case EnumColumns.Sidename
                Return "Sidename"
            Case EnumColumns.Movename
                Return "Movename"
            Case EnumColumns.Adjustment
                Return "Adjustment"
            Case EnumColumns.Servernow
                Return "Servernow"
            Case EnumColumns.Cc
                Return "Cc"
            Case EnumColumns.Coin
                Return "Coin"
            Case EnumColumns.Coinrate
                Return "Coinrate"
            Case EnumColumns.Groupkey
                Return "Groupkey"
            Case EnumColumns.NoColumnName
                Return ""
            Case Else
                ' Reached only for values outside the enum. CType(99, EnumColumns) returns "99",
                ' which then appears as a column name in the SQL.
                Return Col.ToString
        End Select
    End Function
    ''' <summary>
    ''' Builds an ORDER BY clause with a leading space. Movedate descending then Serial gives "
    ''' order by [Movedate] desc,[Serial]". RandomResults adds newid() as a final key, or " order by
    ''' newid() " on its own. No sort columns and no randomness give an empty string.
    ''' </summary>
    Private Function GetSortQuery(ByVal SortCols As List(Of SortColumn), Optional ByVal RandomResults As Boolean = False) As String
        Dim Col As SortColumn
        Dim sb_sort As New StringBuilder
        With sb_sort
            If Not IsNothing(SortCols) AndAlso SortCols.Count > 0 Then
                .Append(" order by ")
                For Each Col In SortCols
                    ' Every entry ends with a comma, and the comma after the last one is removed
                    ' after the loop.
                    .Append("[").Append(GetColumnName(Col.Column)).Append("]").Append(IIf(Col.IsDesc, " desc", "")).Append(",")
                Next
                .Remove(.Length - 1, 1)
            End If

            ' Random ordering is added after any explicit columns, so it only breaks ties among
            ' rows that are equal on those columns.
            If RandomResults = True Then
                If sb_sort.Length > 0 Then
                    .Append(",").Append("newid()")
                Else
                    .Append(" order by newid() ")
                End If
            End If
        End With
        Return sb_sort.ToString
    End Function
    Private Function Getfilters(ByVal Filters As List(Of Criteria), ByRef PList As List(Of SqlParameter)) As String
        Dim sb_where As New StringBuilder
        If Not IsNothing(Filters) Then
            With sb_where
                Dim Filter As Criteria
                Dim AddThisFilter As Boolean = True
                For Each Filter In Filters
                    AddThisFilter = True
                    ' A RangeValues filter whose RangeInfo is disabled is skipped entirely,
                    ' including its connector and any bracket it carries. A bracket placed on it
                    ' therefore disappears from the SQL.
                    If Filter.DataType = SoftexDAO.EnumDataType.RangeValues AndAlso (Not IsNothing(Filter.KeyValue)) Then AddThisFilter = CType(Filter.KeyValue, RangeInfo).Enable
                    If AddThisFilter Then
                        ' A ConditionType other than And_ or OR_ writes no connector, so the
                        ' condition is joined directly to the text before it.
                        Select Case Filter.ConditionType
                            Case EnumCondition_And_Or.And_
                                .Append(" and ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" or ")
                            Case Else

                        End Select

                        ' Only OpenBracket writes text here. CloseBracket is handled after the
                        ' value, so one criterion can both start and end a group only through two
                        ' separate criteria.
                        Select Case Filter.Position
                            Case EnumConditionPosition.OpenBracket
                                .Append("(")
                        End Select

                        ' Contains is written in function-call form, with the operator text before
                        ' an opening bracket and the column and value inside it.
                        Select Case Filter.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(GetOperation(Filter.Operation)).Append("(")
                        End Select

                        ' NoColumnName writes no column, so the operator and value follow the
                        ' connector directly.
                        Select Case Filter.ColName
                            Case EnumColumns.NoColumnName
                            Case Else
                                .Append("[").Append(GetColumnName(Filter.ColName)).Append("]")
                        End Select

                        Select Case Filter.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                .Append(", ")
                            ' NO_Operation writes no operator, and the value follows the column
                            ' directly.
                            Case SoftexDAO.EnumOperation.NO_Operation
                            Case Else
                                .Append(GetOperation(Filter.Operation))
                        End Select


                        Select Case Filter.DataType
                            Case SoftexDAO.EnumDataType.Txt
                                ' Each text value gets its own parameter, named after the column and numbered by
                                ' PList.Count, so two text criteria on one column can stand in one query.
                                Dim PName As String = "@" & GetColumnName(Filter.ColName) & PList.Count
                                Select Case Filter.Operation
                                    Case SoftexDAO.EnumOperation.Contains
                                        ' Contains text is first rewritten by GetSearchQuery.
                                        PList.Add(New SqlParameter(PName, GetSearchQuery(Filter.KeyValue.ToString, Filter.ContainsType)))
                                    Case Else
                                        PList.Add(New SqlParameter(PName, Filter.KeyValue.ToString))
                                End Select
                                .Append(PName)
                            Case SoftexDAO.EnumDataType.ListOfInteger
                                ' The integer list is turned into text by GetSerialsStrFromList
                                ' and written straight into the SQL, not as parameters.
                                .Append(GetSerialsStrFromList(DirectCast(Filter.KeyValue, List(Of Integer))))
                            Case SoftexDAO.EnumDataType.Int
                                ' Int values are written into the SQL as literals after conversion
                                ' to Integer, so a KeyValue of "5" becomes 5.
                                .Append(CType(Filter.KeyValue, Integer))
                            Case EnumDataType.RangeValues
                                If AddThisFilter Then
                                    With CType(Filter.KeyValue, RangeInfo)
                                        ' A range is written as "From And To", each bound a parameter.
                                        sb_where.Append("@" & GetColumnName(Filter.ColName) & PList.Count).Append(" And @").Append(GetColumnName(Filter.ColName) & (PList.Count + 1))
                                        ' The names in the text and the two parameters line up
                                        ' because each Add reads PList.Count at the moment it
                                        ' runs. Example: with 2 parameters already in PList, a
                                        ' Movedate range writes @Movedate2 And @Movedate3 and adds
                                        ' those two parameters.
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .FromValue))
                                        PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, .ToValue))
                                    End With
                                End If
                            ' No_DATA writes no value, for operations whose text needs none.
                            Case SoftexDAO.EnumDataType.No_DATA
                            Case Else
                                ' Values of any other data type go in as a parameter.
                                .Append("@" & GetColumnName(Filter.ColName) & PList.Count)
                                PList.Add(New SqlParameter("@" & GetColumnName(Filter.ColName) & PList.Count, Filter.KeyValue))
                        End Select


                        Select Case Filter.Operation
                            Case SoftexDAO.EnumOperation.Contains
                                ' Closes the Contains call opened before the column.
                                .Append(")")
                        End Select

                        ' The closing bracket comes after the value and any Contains bracket, so
                        ' it ends the group this criterion belongs to.
                        Select Case Filter.Position
                            Case EnumConditionPosition.CloseBracket
                                .Append(")")
                        End Select
                    End If
                Next

            End With
        End If
        Return sb_where.ToString
    End Function
    ''' <summary>
    ''' Splits on single spaces and joins the words with " And " or " Or " according to
    ''' ContainsType. Inside a double-quoted phrase, words are joined with " near " instead.
    ''' Example: "bank fee" rent gives "bank near fee" And rent. A token holding an odd number of
    ''' quotes toggles the phrase state, so a quoted single word leaves it as it was. A token that
    ''' is a lone quote gets no near on either side, so " bank fee " becomes "bank near fee". Empty
    ''' words from repeated spaces are dropped, so "a  b" becomes "a And b".
    ''' </summary>
    Private Function GetSearchQuery(ByVal Str As String, Optional ContainsType As EnumCondition_And_Or = EnumCondition_And_Or.And_) As String
        Dim I As Integer
        Dim Openstr As Boolean
        Dim qstr As New StringBuilder
        With qstr
            ' Only the space character splits words. Tabs and other whitespace stay inside a word.
            Dim instr() As String = Str.Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)

            For I = 0 To (instr.Length - 1)
                If I <> 0 Then
                    If Openstr = True Then
                        ' No near is written next to a token that is a lone quote, so the quote
                        ' sits directly against its neighbour.
                        If instr(I - 1) <> """" And instr(I) <> """" Then
                            .Append(" near ")
                        End If
                    Else
                        ' A ContainsType other than And_ or OR_ writes no joiner, so the words a
                        ' and b outside a phrase become ab.
                        Select Case ContainsType
                            Case EnumCondition_And_Or.And_
                                .Append(" And ")
                            Case EnumCondition_And_Or.OR_
                                .Append(" Or ")
                        End Select
                    End If
                End If
                ' The number of quotes is the length minus the length with quotes removed. A "bank
                ' token has 1 quote and toggles the phrase state, while "bank" has 2 and leaves it
                ' unchanged.
                If (instr(I).Length - instr(I).Replace("""", "").Length) Mod 2 = 1 Then
                    If Openstr = True Then
                        Openstr = False
                    Else
                        Openstr = True
                    End If
                End If
                qstr.Append(instr(I))
            Next
        End With
        Return qstr.ToString
    End Function
    ' Remove Noise words and Multiple Spaces leaving one space only
    Public Function StripNoiseWords(ByVal s As String) As String
        ' Removes the listed words, the single digits 0 to 9 and every single letter, ignoring
        ' case, then collapses runs of whitespace to one space and trims. "The fee for a bank"
        ' becomes "fee bank". A multi-digit number such as 12 stays, because no word boundary
        ' falls between its digits.
        Dim strippedX As String
        ' Each alternative can take one whitespace character on each side, and the match is
        ' replaced by a single space. That is why the collapse step below is needed.
        Dim NoiseWordPattern As String = "\s?\b(?:about|1|after|2|all|also|3|an|4|and|5|another|6|any|7|are|8|as|9|at|0|be|$|because|been|before|being|between|both|but|by|came|can|come|could|did|do|does|each|else|for|from|get|got|has|had|he|have|her|here|him|himself|his|how|if|in|into|is|it|its|just|like|make|many|me|might|more|most|much|must|my|never|no|now|of|on|only|or|other|our|out|over|re|said|same|see|should|since|so|some|still|such|take|than|that|the|their|them|then|there|these|they|this|those|through|to|too|under|up|use|very|want|was|way|we|well|were|what|when|where|which|while|who|will|with|would|you|your|a|b|c|d|e|f|g|h|i|j|k|l|m|n|o|p|q|r|s|t|u|v|w|x|y|z)\b\s?"
        strippedX = Regex.Replace(s, NoiseWordPattern, " ", RegexOptions.IgnoreCase)
        ' Get rid of the multiple spaces, leaving one space
        strippedX = Regex.Replace(strippedX, "\s+", " ")
        Return strippedX.Trim 'Remove leading and trailing whitespace
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' Set by the first Dispose call. A later call finds it set and does not clear DataObj again.
    ''' </summary>
    Private disposedValue As Boolean ' To detect redundant calls
    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' Clearing the cached record is the only cleanup here, since connections are opened and
        ' disposed within each call. The disposing argument is not read.
        If Not disposedValue Then
            DataObj = Nothing
        End If
        disposedValue = True
    End Sub
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#Region "Properties"
    ''' <summary>
    ''' Every column property follows this pattern. The getter returns the cached record when it
    ''' holds Serial; otherwise it loads Serial and caches it. The setter writes one column by
    ''' serial when UpdateDB is True, and updates the cache, if it holds Serial, when
    ''' UpdateInternalObj is True.
    ''' </summary>
    Public Property Movedate(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            ' The cache matches only on Serial. Example: with serial 7 cached, Bank(7) answers
            ' from memory, Bank(9) loads 9 and evicts 7, and the next Bank(7) reads the database
            ' again.
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movedate
            Else
                ' LoadItem replaces DataObj as it loads, and its result is passed through
                ' CheckLoaded with the requested serial before the field is read.
                Return CheckLoaded(LoadItem(Serial), Serial).Movedate
            End If
        End Get
        Set(ByVal value As Integer)
            ' With UpdateDB False, no SQL runs. With UpdateInternalObj True, only the cached value
            ' changes, and the getter returns a value the table does not yet hold.
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Movedate)
                ' The serial is written into the SQL as a literal and the value goes in as a
                ' parameter. Serial 42 gives Update Bankmoves set [Movedate]=@Movedate where
                ' Serial=42. A serial with no row updates nothing and raises no error.
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    ' The parameter type is inferred from the Integer value by AddWithValue.
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        ' A caller's connection is already open with its transaction, so only a
                        ' new connection is opened here.
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        ' Inside a caller's transaction, a failed write raises a new exception that
                        ' carries the original. Outside one, it is logged and then raised the same
                        ' way, so the cache below is not updated.
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Movedate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        ' Only a connection created by this setter is disposed. A transaction's
                        ' connection stays with its caller.
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                ' The cache takes the value only if it holds this Serial; otherwise it is left
                ' alone and the next getter loads the row from the database.
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Movedate = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern as Movedate, with a String value. A Nothing value leaves the parameter without
    ''' a value, so SqlClient rejects the command and the catch raises an exception.
    ''' </summary>
    Public Property Movetext(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movetext
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movetext
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Movetext)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Movetext")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Movetext = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. ToString_Details looks up the printed bank name by this value
    ''' in the offline banks table.
    ''' </summary>
    Public Property Bank(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Bank
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Bank
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Bank)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Bank")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Bank = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' DeleteBankMoveVoucher reads this getter to choose its log reason, and ToString_Details uses
    ''' Qtyin to pick the in or out title. Moving an amount between Qtyin and Qtyout therefore
    ''' changes both.
    ''' </summary>
    Public Property Qtyin(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyin
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Qtyin)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Qtyin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Qtyin = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' ToString_Details prints Qtyin + Qtyout as one amount. Qtyin 0 with Qtyout 300 prints 300.00
    ''' under the out voucher title.
    ''' </summary>
    Public Property Qtyout(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Qtyout
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Qtyout
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Qtyout)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Qtyout")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Qtyout = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. The setter updates this single column, and no related row in
    ''' another table is touched.
    ''' </summary>
    Public Property Safemove(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Safemove
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Safemove
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Safemove)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Safemove")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Safemove = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. Inside a caller's transaction, the cache is updated right
    ''' after the write, before the caller commits, so it can hold a value that a later rollback
    ''' removes from the table.
    ''' </summary>
    Public Property Guard(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Guard
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Guard
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Guard)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Guard")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Guard = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. ToString_Details looks up the creator's name by this value.
    ''' DeleteBankMoveVoucher logs under its own Scode_ argument, not this column.
    ''' </summary>
    Public Property Scode(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Scode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Scode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Scode)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Scode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Scode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. DeleteBankMoveVoucher branches on the stored move code, so
    ''' changing it changes which partner rows and check status a later voucher delete handles.
    ''' </summary>
    Public Property Movecode(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movecode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Movecode)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Movecode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Movecode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. For check collection and deduction moves,
    ''' DeleteBankMoveVoucher reads this column to find the check whose status it resets.
    ''' </summary>
    Public Property Check(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Check
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Check
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Check)
                ' The column name is bracketed here, as in every setter, which matters for this
                ' one because CHECK is a T-SQL reserved word.
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Check")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Check = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. Sidecode and Sidename are written by separate setters, so
    ''' changing one leaves the other as it was.
    ''' </summary>
    Public Property Sidecode(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidecode
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidecode
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Sidecode)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Sidecode")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Sidecode = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with a String. ToString_Details prints this value after the account name label.
    ''' </summary>
    Public Property Sidename(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Sidename
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Sidename
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Sidename)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Sidename")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Sidename = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with a String. Neither ToString_Details nor DeleteBankMoveVoucher reads this
    ''' column.
    ''' </summary>
    Public Property Movename(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As String
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Movename
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Movename
            End If
        End Get
        Set(ByVal value As String)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Movename)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Movename")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Movename = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. A getter call for a serial other than the cached one reloads
    ''' the whole row, not just this column.
    ''' </summary>
    Public Property Adjustment(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Adjustment
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Adjustment
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Adjustment)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Adjustment")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Adjustment = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with a Date. SaveData neither inserts nor updates this column, so this setter
    ''' and UpdateDataTable, when its Columns list includes Servernow, are the only code here that
    ''' writes it.
    ''' </summary>
    Public Property Servernow(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Date
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Servernow
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Servernow
            End If
        End Get
        Set(ByVal value As Date)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Servernow)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Servernow")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Servernow = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. A cached record for a different serial keeps its old value
    ''' until it is reloaded.
    ''' </summary>
    Public Property Cc(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Cc
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Cc
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Cc)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Cc")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Cc = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. ToString_Details treats 0 as the local currency and prints
    ''' LocalCoinName with no rate line.
    ''' </summary>
    Public Property Coin(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coin
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Coin
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Coin)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Coin")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Coin = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with a Decimal. ToString_Details prints the rate only when Coin is not 0, with
    ''' two decimals, so 3.7525 shows as 3.75.
    ''' </summary>
    Public Property Coinrate(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Decimal
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Coinrate
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Coinrate
            End If
        End Get
        Set(ByVal value As Decimal)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Coinrate)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Coinrate")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Coinrate = value
                End If
            End If
        End Set
    End Property
    ''' <summary>
    ''' Same pattern with an Integer. DeleteBankMoveVoucher deletes Exchange_Currency rows whose
    ''' Groupkey equals the deleted serial, so changing Groupkey changes which rows go with it.
    ''' </summary>
    Public Property Groupkey(ByVal Serial As Integer, _
                        Optional ByVal UpdateDB As Boolean = True, _
                        Optional ByVal UpdateInternalObj As Boolean = True, _
                        Optional ByVal DBTrans As SqlClient.SqlTransaction = Nothing) As Integer
        Get
            If Not IsNothing(DataObj) AndAlso DataObj.Serial = Serial Then
                Return DataObj.Groupkey
            Else
                Return CheckLoaded(LoadItem(Serial), Serial).Groupkey
            End If
        End Get
        Set(ByVal value As Integer)
            If UpdateDB = True Then
                Dim _ColName As String
                Dim concnx As SqlConnection
                Dim sb_Query As New StringBuilder("Update Bankmoves set ")
                _ColName = GetColumnName(EnumColumns.Groupkey)
                sb_Query.Append("[").Append(_ColName).Append("]=@").Append(_ColName).Append(" where ").Append(GetColumnName(EnumColumns.Serial)).Append("=").Append(Serial)
                concnx = Nothing
                Dim IncludedInTrans As Boolean = False
                If IsNothing(DBTrans) Then
                    concnx = New SqlConnection(ConStr)
                Else
                    concnx = DBTrans.Connection
                    IncludedInTrans = True
                End If
                Using cmd = New SqlCommand(sb_Query.ToString, concnx)
                    sb_Query = Nothing
                    cmd.Parameters.AddWithValue("@" & _ColName, value)
                    Try
                        If IncludedInTrans = True Then
                            cmd.Transaction = DBTrans
                        Else
                            concnx.Open()
                        End If
                        cmd.ExecuteNonQuery()
                        If IncludedInTrans = False Then concnx.Close()
                    Catch ex As Exception
                        If IncludedInTrans = True Then Throw New Exception(ex.Message, ex)
                        LogError(ex, " ::Bankmoves.Groupkey")
                        Throw New Exception(ex.Message, ex)
                    Finally
                        If IncludedInTrans = False Then concnx.Dispose()
                    End Try
                End Using
            End If
            ' As in every setter, the cache is touched only when it already holds this Serial, so
            ' a setter call never loads a row into the cache.
            If UpdateInternalObj = True Then
                If IsNothing(DataObj) = False AndAlso DataObj.Serial = Serial Then
                    DataObj.Groupkey = value
                End If
            End If
        End Set
    End Property
#End Region

End Class
