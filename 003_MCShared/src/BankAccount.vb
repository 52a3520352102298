' Reads and writes one bank's money movements in the SQL Server bankmoves table, with the bank set
' by the serial passed to the constructor. Instance members use that serial to read the balance,
' SWIFT data and per-coin balances, and to change a move's cost center, each opening and closing
' its own connection. Shared members filter the cached banks table for display and load voucher
' detail rows. AddBankMoveInTrans and UpdateBankMoveGroupKey run on a connection and transaction
' the caller has already opened, so the caller commits or rolls back. The self-connecting members
' log failures and return 0, Nothing or False, while the transactional ones let exceptions reach
' the caller.
Imports System
Imports System.Data
Imports System.Text.RegularExpressions
Imports System.Text
Imports Telerik.WinControls.UI
Imports SoftexEngine

Public Class BankAccount
    Implements IDisposable
#Region "Class Variables And Properties"
    Dim Serial As Integer = 0
    ''' <summary>
    ''' Read once at construction; only Balance and UpdateBankMoveCostCenter use it, while the other
    ''' members fetch the connection string again on each call.
    ''' </summary>
    Dim ConnStr As String = ""

#End Region

#Region "Class Enums and Constants"

#End Region

#Region "Class Constructors"
    Sub New(ByVal BankCode_ As Integer)
        Serial = BankCode_
        ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)
    End Sub
#End Region

    Public Shared Function GetData_4_Web(ByVal Status As SystemEnums.EnumStatus, ByVal Name As String, ByVal RowNumber As SoftexDAO.RangeInfo) As DataTable
        ' Only current rows are used, the serial 0 row is excluded, and rows are sorted by name,
        ' so the row positions used below are positions in that sorted order.
        Using cDv As New DataView(MC_Shared.OfflineStorageModule.GetBanksTbl, "serial<>0", "name", DataViewRowState.CurrentRows)
            ' The enum's numeric value is appended to the filter, and ShowAll adds no status
            ' condition.
            If Status <> SystemEnums.EnumStatus.ShowAll Then cDv.RowFilter += " and status=" & Status
            ' Single quotes are doubled so the name stays inside the LIKE literal and matches
            ' anywhere in the bank name; *, %, [ and ] are bracketed so they match literally.
            If Name.Trim.Length > 0 Then cDv.RowFilter += " and name like '%" & EscapeLikeValue(Name).Replace("'", "''") & "%'"
            ' Keeps only positions FromValue to ToValue, both inclusive, and only when a range is
            ' given and enabled. The loop runs backwards so a deletion never shifts rows not yet
            ' visited. For example, with 10 rows, From 2 and To 4, rows 9 to 5 and then 1 and 0
            ' are deleted, leaving 3 rows.
            If cDv.Count > 0 AndAlso Not IsNothing(RowNumber) AndAlso RowNumber.Enable Then
                For I As Integer = cDv.Count - 1 To 0 Step -1
                    If I > RowNumber.ToValue Or I < RowNumber.FromValue Then
                        cDv.Delete(I)
                    End If
                Next
            End If
            ' Copies the remaining rows into a new table, in sorted order.
            Return cDv.ToTable
        End Using
    End Function

    ''' <summary>
    ''' Net of all the bank's moves, qtyin minus qtyout; isnull gives 0 when the bank has no moves.
    ''' A failure also returns 0, so callers cannot tell it from a zero balance.
    ''' </summary>
    Public ReadOnly Property Balance() As Decimal
        Get
            Dim Balance_ As Decimal
            Using Cn As New SqlClient.SqlConnection(ConnStr)
                Try
                    Using Cmd As New SqlClient.SqlCommand("select isnull(sum(qtyin-qtyout),0) from bankmoves where bank=@serial", Cn)

                        With Cmd.Parameters
                            .AddWithValue("@serial", Serial)
                        End With

                        Cn.Open()
                        ' The scalar is an Object and is converted implicitly to Decimal.
                        Balance_ = Cmd.ExecuteScalar()
                        Cn.Close()

                        Return Balance_
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString)
                    Return 0D
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Returns an empty string when swiftdata is NULL, Nothing when no bank row matches
    ''' (ExecuteScalar yields Nothing), and Nothing on error after logging.
    ''' </summary>
    Public ReadOnly Property SwiftData() As String
        Get
            Dim Swift As String
            Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
                Try
                    Using Cmd As New SqlClient.SqlCommand("select isnull(swiftdata,'') from banks where serial=@serial", CN)
                        With Cmd.Parameters
                            .AddWithValue("@serial", Serial)
                        End With

                        CN.Open()
                        Swift = Cmd.ExecuteScalar()
                        CN.Close()
                        Return Swift
                    End Using
                Catch ex As Exception
                    LogError(ex.ToString & " :: @BankAccount.SwiftData")
                    Return Nothing
                End Try
            End Using
        End Get
    End Property

    ''' <summary>
    ''' Inserts one move on the caller's open connection and transaction and returns the identity
    ''' value the batch selects. It never opens or closes the connection, and exceptions propagate
    ''' so the caller can roll back the whole transaction.
    ''' </summary>
    Public Shared Function AddBankMoveInTrans(ByVal Bank As Integer, ByVal MoveDate As Integer, ByVal movetext As String, ByVal qtyin As Decimal, ByVal qtyout As Decimal, ByVal safemove As Integer, ByVal guard As Integer, ByVal scode As Integer, ByVal movecode As SystemEnums.EnumBankMovesCodes, ByVal check As Integer, ByVal sidecode As Integer, ByVal sidename As String, ByVal movename As String, ByVal cc As Integer, ByVal coin As Integer, ByVal coinrate As Decimal, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction, ByVal GroupKey As Integer, ByVal Adjustment As Integer) As Integer
        Using Cmd As New SqlClient.SqlCommand("insert into bankmoves (bank,movedate,movetext,qtyin,qtyout,safemove,guard,scode,movecode,[check],sidecode,sidename,movename,cc,coin,coinrate,groupkey,adjustment) values (@bank,@movedate,@movetext,@qtyin,@qtyout,@safemove,@guard,@scode,@movecode,@check,@sidecode,@sidename,@movename,@cc,@coin,@coinrate,@groupkey,@adjustment); select @@identity", CN, DBTrans)

            With Cmd.Parameters
                .AddWithValue("@bank", Bank)
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@movetext", movetext)
                .AddWithValue("@qtyin", qtyin)
                .AddWithValue("@qtyout", qtyout)
                .AddWithValue("@safemove", safemove)
                .AddWithValue("@guard", guard)
                .AddWithValue("@scode", scode)
                .AddWithValue("@movecode", movecode)
                .AddWithValue("@check", check)
                .AddWithValue("@sidecode", sidecode)
                .AddWithValue("@sidename", sidename)
                .AddWithValue("@movename", movename)
                .AddWithValue("@cc", cc)
                .AddWithValue("@coin", coin)
                .AddWithValue("@coinrate", coinrate)
                .AddWithValue("@groupkey", GroupKey)
                .AddWithValue("@adjustment", Adjustment)
            End With

            ' The identity comes back as a numeric Object and is narrowed to Integer.
            Return CType(Cmd.ExecuteScalar(), Integer)
        End Using
    End Function

    ''' <summary>
    ''' Sets the group key of an existing move inside the caller's transaction. If no row has that
    ''' serial, nothing changes and no error is raised.
    ''' </summary>
    Public Shared Sub UpdateBankMoveGroupKey(ByVal BankMoveId As Integer, ByVal GroupKey As Integer, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction)
        Using Cmd As New SqlClient.SqlCommand("update bankmoves set groupkey=@groupkey where serial=@serial", CN, DBTrans)
            With Cmd.Parameters
                .AddWithValue("@groupkey", GroupKey)
                .AddWithValue("@serial", BankMoveId)
            End With
            Cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' The Serial parameter hides the class field: here it is a bank move's serial, not the bank's.
    ''' The function returns True even when no row matched.
    ''' </summary>
    Public Function UpdateBankMoveCostCenter(ByVal Serial As Integer, ByVal CC As Integer) As Boolean
        Using Cn As New SqlClient.SqlConnection(ConnStr)
            Try
                Using Cmd As New SqlClient.SqlCommand("update bankmoves set cc=@cc where serial=@serial", Cn)

                    With Cmd.Parameters
                        .AddWithValue("@serial", Serial)
                        .AddWithValue("@cc", CC)
                    End With

                    Cn.Open()
                    Cmd.ExecuteNonQuery()
                    Cn.Close()
                End Using
                Return True
            Catch ex As Exception
                LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function

    Public Shared Function GetRelatedDebitMoves_BankInVoucher(ByVal BankMoveSerial_ As Integer, ByVal GetExpensesTable_ As Boolean, ByVal GetCreditosAndDebitorsTable_ As Boolean) As DataSet
        ' Builds a batch of up to two selects, joined by a semicolon only when one is already
        ' present. Tables fill in order, so the expenses table comes first when requested,
        ' otherwise the tree moves table is the first.
        Dim sqlText As New StringBuilder("")
        With sqlText
            If GetExpensesTable_ Then
                If .ToString.Trim.Length > 0 Then .Append(";")
                .Append("select etype,amount,movetext,cc,activity from expenses where bankmove=@bankmove")
            End If
            If GetCreditosAndDebitorsTable_ Then
                If .ToString.Trim.Length > 0 Then .Append(";")
                .Append("select tm.treeentity,tm.debit,tm.movetxt as movetext,t.flagtype from TreeMoves tm inner join TreeEntities t on t.serial=tm.TreeEntity where debit<>0 and bankmove=@bankmove")
            End If
        End With

        Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                ' If both flags are False the command text is empty, Fill throws, and the error is
                ' logged and Nothing returned.
                Using DA As New SqlClient.SqlDataAdapter(sqlText.ToString, CN)
                    With DA.SelectCommand.Parameters
                        .AddWithValue("@bankmove", BankMoveSerial_)
                    End With

                    Dim DS As New DataSet("D")
                    DA.Fill(DS)
                    Return DS
                End Using
            Catch ex As Exception
                LogError(ex.ToString & " :: @GetRelatedDebitMoves_BankInVoucher")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Converts every move to coin units by dividing by its coinrate before summing per coin, e.g.
    ''' qtyin 300 at rate 3 adds 100. Rows with coinrate 0 are excluded, so the division cannot
    ''' fail. Any "]" in the column name is doubled so the name stays one bracketed identifier.
    ''' </summary>
    Public Function GetAllCoinsBalancesReport(ByVal BalanceFieldName As String) As DataTable
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using Cmd As New SqlClient.SqlCommand("select sum((qtyin/coinrate)-(qtyout/coinrate)) as [" & BalanceFieldName.Replace("]", "]]") & "],coin from bankmoves where bank=@bank and coinrate<>0 group by coin", Cn)

                    With Cmd.Parameters
                        .AddWithValue("@bank", Serial)
                    End With
                    Using DA As New SqlClient.SqlDataAdapter(Cmd)
                        Dim DT As New DataTable("d")
                        DA.Fill(DT)
                        Return DT
                    End Using
                End Using
            Catch ex As Exception
                LogError(ex.ToString)
                Return Nothing
            End Try
        End Using
    End Function

#Region "IDisposable Support"
    ''' <summary>
    ''' The class holds no unmanaged or disposable fields, so disposing only sets this flag.
    ''' </summary>
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
            End If
        End If
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ''' <summary>
    ''' Calling this more than once is harmless because the flag makes the later calls do nothing.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

#End Region
End Class
