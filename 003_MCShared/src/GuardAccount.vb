' Reads and writes guard records, cheque records and the guardchecks rows that link them in a SQL
' Server database. The three insert methods and the two cheque status updates run on a connection
' and transaction the caller supplies, so the caller decides when they commit. AddNewGuardinTrans
' and AddNewCheckRecordinTrans each return the new code read back from @newcode, and
' AddGuardCheck_Link_RecordinTrans needs both codes, so it runs after them. The read methods open
' their own connections and, on failure, log the exception and return Nothing or an object with
' HasData set to False. UpdateGuardCostCenter is the only instance method that touches the
' database; it uses the connection string captured by the constructor.
Imports SoftexEngine

Public Class GuardAccount
    Implements IDisposable
    ''' <summary>
    ''' Connection string used only by the instance method UpdateGuardCostCenter and set once in
    ''' New; the shared methods get their connection strings on each call.
    ''' </summary>
    Private ConnStr As String = ""
#Region "Public Shared  : "
    ''' <summary>
    ''' Returns one more than the highest code stored for the given guard type. isnull turns the
    ''' empty max into 0, so a type with no rows gets 1. With codes 5 and 9 for the type, it returns
    ''' 10. Exceptions are not caught and reach the caller. The query runs on its own connection,
    ''' outside any caller transaction.
    ''' </summary>
    Public Shared Function GetNextCode_WithoutExceptionHandling(_GuardType As SystemEnums.EnumGuardTypes) As Integer
        Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Using cmd As New SqlClient.SqlCommand("select isnull(max(code),0) from guards where gtype=@gtype", CN)
                cmd.Parameters.AddWithValue("@gtype", CInt(_GuardType))
                CN.Open()
                Dim x As Object = cmd.ExecuteScalar
                CN.Close()
                ' ExecuteScalar returns Object, so the addition relies on Visual Basic late
                ' binding to produce the Integer result.
                Return x + 1
            End Using
        End Using
    End Function
    ''' <summary>
    ''' Runs the addguard command on the caller's open connection and active transaction, and
    ''' returns the new guard code. The caller must open CN, start DBTrans, and commit or roll back
    ''' afterwards; this method does neither.
    ''' </summary>
    Public Shared Function AddNewGuardinTrans(ByVal MoveDate As Integer, ByVal Guardtype As SystemEnums.EnumGuardTypes, ByVal Code As Integer, ByVal MoveCode As Integer, ByVal SideCode As Integer, ByVal SideName As String, ByVal MoveName As String, ByVal MoveText As String, ByVal Safe As Integer, ByVal CC As Integer, ByVal Activity As Integer, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction, coin As Integer, CoinRate As Decimal) As Integer
        ' A zero coin forces the rate to 1 whatever was passed, so the check below only rejects
        ' rates that come with a nonzero coin. For example, coin 0 with rate -5 becomes rate 1 and
        ' is accepted, while coin 3 with rate 0 throws.
        If coin = 0 Then CoinRate = 1
        If CoinRate <= 0 Then Throw New Exception("Logical Validation Error within GuardAccount.AddNewGuardinTrans , CoinRate cannot be equal or less than Zero")
        ' The command comes from StartupRoutines.DB.GetCommand and is already bound to CN and
        ' DBTrans. It must already carry a @newcode parameter, because that parameter is read back
        ' after execution.
        Using Cmd As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("addguard", CN, DBTrans, True, True, True, True)
            With Cmd.Parameters
                .AddWithValue("@movedate", MoveDate)
                .AddWithValue("@gtype", Guardtype)
                .AddWithValue("@code", Code)
                ' @scode is not a parameter of this method; it is taken from
                ' StartupRoutines.Scode.
                .AddWithValue("@scode", StartupRoutines.Scode)
                .AddWithValue("@movecode", MoveCode)
                .AddWithValue("@sidecode", SideCode)
                .AddWithValue("@sidename", SideName)
                .AddWithValue("@movename", MoveName)
                .AddWithValue("@movetext", MoveText)
                .AddWithValue("@safe", Safe)
                .AddWithValue("@cc", CC)
                .AddWithValue("@activity", Activity)
                .AddWithValue("@coin", coin)
                .AddWithValue("@coinrate", CoinRate)

            End With
            Cmd.ExecuteNonQuery()
            ' The parameter value is an Object and is converted to the Integer return type; a
            ' DBNull value would raise a cast exception here.
            Return Cmd.Parameters("@newcode").Value
        End Using
    End Function
    Public Shared Function AddNewCheckRecordinTrans(ByVal PayDate As Integer, ByVal Amount As Decimal, ByVal Person As String, ByVal bankname As String, ByVal Status As SystemEnums.EnumCheckStatus, ByVal CheckType As SystemEnums.EnumCheckType, ByVal ManualNo As String, ByVal Safe As Integer, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction, Coin As Integer, CoinRate As Decimal, Bank As Integer) As Integer
        ' Same coin rule as for guards: coin 0 means rate 1, and any other coin needs a rate above
        ' zero.
        If Coin = 0 Then CoinRate = 1
        If CoinRate <= 0 Then Throw New Exception("Logical Validation Error within GuardAccount.AddNewCheckRecordInTrans , CoinRate cannot be equal or less than Zero")
        Using Cmd As SqlClient.SqlCommand = StartupRoutines.DB.GetCommand("addcheck", CN, DBTrans, True, True, True, True)
            With Cmd.Parameters
                .AddWithValue("@paydate", PayDate)
                .AddWithValue("@amount", Amount)
                .AddWithValue("@person", Person)
                .AddWithValue("@bankname", bankname)
                .AddWithValue("@status", Status)
                .AddWithValue("@checktype", CheckType)
                .AddWithValue("@manualno", ManualNo)
                .AddWithValue("@safe", Safe)
                .AddWithValue("@coin", Coin)
                .AddWithValue("@coinrate", CoinRate)
                .AddWithValue("@bank", Bank)
            End With
            Cmd.ExecuteNonQuery()
            Return Cmd.Parameters("@newcode").Value
        End Using
    End Function
    ''' <summary>
    ''' Adds one guardchecks row pairing a guard with a cheque. It uses the caller's transaction, so
    ''' the link commits or rolls back together with the guard and cheque rows. The column name
    ''' check is bracketed because CHECK is a reserved word in SQL Server.
    ''' </summary>
    Public Shared Sub AddGuardCheck_Link_RecordinTrans(ByVal Guard As Integer, ByVal Check As Integer, ByRef cn As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction)
        Using cmd As New SqlClient.SqlCommand("insert into guardchecks (guard,[check]) values (@guard,@check)", cn, DBTrans)
            With cmd.Parameters
                .AddWithValue("@guard", Guard)
                .AddWithValue("@check", Check)
            End With
            cmd.ExecuteNonQuery()
        End Using
    End Sub

    ''' <summary>
    ''' Sets the status, close date and close text of one cheque by serial. If no cheque has that
    ''' serial, no row changes and nothing is reported.
    ''' </summary>
    Public Shared Sub UpdateCheckStatusinTrans(ByVal CheckSerial As Integer, ByVal NewStatus As Integer, ByVal CloseDate As Integer, ByVal CloseText As String, ByRef CN As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction)
        Using CMD As SqlClient.SqlCommand = New SqlClient.SqlCommand("update checks set status=@status,closedate=@closedate,closetext=@closetext where serial=@serial", CN, DBTrans)
            With CMD.Parameters
                .AddWithValue("@serial", CheckSerial)
                .AddWithValue("@closedate", CloseDate)
                .AddWithValue("@closetext", CloseText)
                .AddWithValue("@status", NewStatus)
            End With
            CMD.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Sets the status and overwrites the bank column with BankOrSideCode. Unlike
    ''' UpdateCheckStatusinTrans, it leaves closedate and closetext as they were.
    ''' </summary>
    Public Shared Sub UpdateCheckStatusToBank(ByVal CheckSerial As Integer, ByVal NewStatus As SystemEnums.EnumCheckStatus, BankOrSideCode As Integer, ByRef cn As SqlClient.SqlConnection, ByRef DBTrans As SqlClient.SqlTransaction)
        Using cmd As New SqlClient.SqlCommand("update checks set status=@status,bank=@bank where serial=@serial", cn, DBTrans)
            With cmd.Parameters
                .AddWithValue("@serial", CheckSerial)
                .AddWithValue("@status", NewStatus)
                .AddWithValue("@bank", BankOrSideCode)
            End With
            cmd.ExecuteNonQuery()
        End Using
    End Sub
    ''' <summary>
    ''' Builds a column list and a set of AND-joined criteria for Checks_DAO and returns the first
    ''' table of the result. The check type filter is always applied. Status is skipped for ShowAll;
    ''' bank, safe and serial are skipped when 0; the two date filters and the coin filter apply
    ''' only when Enabled. For example, bank 0, safe 4 and status ShowAll yield only the type and
    ''' safe criteria.
    ''' </summary>
    Public Shared Function GetChecksData(_CheckType_obligatory As SystemEnums.EnumCheckType, _Bank As Integer, _Safe As Integer, _CheckStatus As SystemEnums.EnumCheckStatus, _PayDateFilter As DataStructures.ObjDateFilter, _CloseDateFilter As DataStructures.ObjDateFilter, _Coin As OptionalParameters.OptionalInteger, _CheckSerial As Integer) As DataTable
        ' The Using block disposes the DAO when the method returns, on both the success path and
        ' the Nothing path.
        Using CheckDAO As New MC_Shared.Checks_DAO(StartupRoutines.DB.ExposeDbCnString(1234), StartupRoutines.DB.GetDBName())
            Dim ColsList As New List(Of Checks_DAO.EnumColumns)
            Dim WhereCriteria As New List(Of Checks_DAO.Criteria)
            With ColsList
                .Add(Checks_DAO.EnumColumns.Serial)
                .Add(Checks_DAO.EnumColumns.Manualno)
                .Add(Checks_DAO.EnumColumns.Paydate)
                .Add(Checks_DAO.EnumColumns.Person)
                .Add(Checks_DAO.EnumColumns.Bankname)
                .Add(Checks_DAO.EnumColumns.Amount)
                .Add(Checks_DAO.EnumColumns.Coin)
                .Add(Checks_DAO.EnumColumns.Coinrate)
            End With
            With WhereCriteria
                .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Checktype, SoftexDAO.EnumDataType.Int, _CheckType_obligatory, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                If _CheckStatus <> SystemEnums.EnumCheckStatus.ShowAll Then .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Status, SoftexDAO.EnumDataType.Int, _CheckStatus, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                If _Bank <> 0 Then .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Bank, SoftexDAO.EnumDataType.Int, _Bank, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                If _Safe <> 0 Then .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Safe, SoftexDAO.EnumDataType.Int, _Safe, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                If _PayDateFilter.Enabled = True Then
                    ' Adds a Between criterion on the pay date, from FromDate to ToDate, wrapped
                    ' in a RangeInfo.
                    .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Paydate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, _PayDateFilter.FromDate, _PayDateFilter.ToDate), SoftexDAO.EnumOperation.Between, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                End If
                If _CloseDateFilter.Enabled = True Then
                    .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Closedate, SoftexDAO.EnumDataType.RangeValues, New SoftexDAO.RangeInfo(True, _CloseDateFilter.FromDate, _CloseDateFilter.ToDate), SoftexDAO.EnumOperation.Between, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                End If
                If _Coin.Enabled = True Then
                    .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Coin, SoftexDAO.EnumDataType.Int, _Coin.Value, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                End If
                If _CheckSerial <> 0 Then
                    .Add(New Checks_DAO.Criteria(Checks_DAO.EnumColumns.Serial, SoftexDAO.EnumDataType.Int, _CheckSerial, SoftexDAO.EnumOperation.Equal, SoftexDAO.EnumCondition_And_Or.And_, SoftexDAO.EnumConditionPosition.NoBrackets, SoftexDAO.EnumCondition_And_Or.And_))
                End If

            End With

            ' Only the sort setup and the query are inside the Try; an exception while building
            ' the criteria above propagates to the caller instead of being logged.
            Try
                Dim SortColumns As New List(Of Checks_DAO.SortColumn)
                With SortColumns
                    ' Rows are ordered by pay date.
                    .Add(New Checks_DAO.SortColumn(Checks_DAO.EnumColumns.Paydate, False))
                End With

                Return CheckDAO.GetDataTable(ColsList, WhereCriteria, Nothing, 0, SortColumns, False, Nothing, Nothing).Tables(0)


            Catch ex As Exception
                Softex_Library_Variables_and_Routines.LogError(ex.ToString & "GuardAccount.GetChecksData")
                ' Callers receive Nothing on any query error, so they must test for it before
                ' using the table.
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Returns the cheques linked to a guard through guardchecks, ordered by pay date. Returns an
    ''' empty table when the guard has no links and Nothing on error. An optional connection string
    ''' overrides the default.
    ''' </summary>
    Public Shared Function GetGuardChecksDataTable(ByVal GuardSerial As Integer, Optional ByVal OverrRideConnectionString_ As String = "") As DataTable

        Dim ConnStr As String = OverrRideConnectionString_
        ' An override that is empty or only whitespace falls back to SharedFunctions.GetConStr.
        If ConnStr.Trim.Length = 0 Then ConnStr = SharedFunctions.GetConStr()
        Using CN As New SqlClient.SqlConnection(ConnStr)
            Try
                Dim dt As New DataTable("d")
                ' The subquery collects the check ids linked to the guard serial. The adapter's
                ' Fill opens the closed connection itself and closes it again, so CN.Open is not
                ' needed.
                Using Mydataadapter As New SqlClient.SqlDataAdapter("select manualno,paydate,amount,person,serial,coin,coinrate,bankname,status,closedate,closetext from checks where serial in (select [check] from guardchecks where guard=@serial) order by paydate", CN)
                    With Mydataadapter.SelectCommand.Parameters
                        .AddWithValue("@serial", GuardSerial)
                    End With
                    Mydataadapter.Fill(dt)
                End Using
                Return dt
            Catch ex As Exception
                Softex_Library_Variables_and_Routines.LogError(ex.ToString & "GuardAccount.GetGuardChecksDataTable")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Plain holder filled by GetCheckBasicDataObj; HasData tells whether a cheque row was found
    ''' and read.
    ''' </summary>
    Public Class ObjCheck
        Public HasData As Boolean
        Public Serial As Integer
        Public PayDate As Integer
        Public Amount As Decimal
        Public Coin As Integer
        Public CoinRate As Decimal
        Public Person As String
        Public BankName As String
        Public Status As SystemEnums.EnumCheckStatus
        ''' <summary>
        ''' Derived from the integer rejected column: 0 gives False, and any other value gives True.
        ''' </summary>
        Public Rejected As Boolean
        Public CheckType As SystemEnums.EnumCheckType
        Public Remarks As String
        Public ManualNo As String
        Public Safe As Integer
        Public Bank As Integer
        Public CloseText As String
        Public CloseDate As Integer
    End Class
    ''' <summary>
    ''' Plain holder filled by GetGuardBasicData. Coin defaults to 0 and CoinRate to 1, the same
    ''' pairing the insert methods apply when coin is 0.
    ''' </summary>
    Public Class ObjGuardBasicData
        Public Hasdata As Boolean
        Public Movedate As Integer
        Public MoveText As String
        Public GuardType As SystemEnums.EnumGuardTypes
        Public Code As Integer
        Public SideName As String
        Public SafeName As String
        Public MoveName As String
        Public MoveCode As Integer
        Public Coin As Integer = 0
        Public CoinRate As Decimal = 1
        Public Amount As Decimal
    End Class
    ''' <summary>
    ''' Always returns an object, never Nothing. HasData is False when no row matches or any
    ''' exception occurs. If an exception hits partway through reading, the fields assigned before
    ''' it keep their values.
    ''' </summary>
    Public Shared Function GetCheckBasicDataObj(ByVal Serial As Integer) As ObjCheck
        Dim obj As New ObjCheck
        Using CN As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Using cmd As New SqlClient.SqlCommand("select * from [checks] where serial=@serial", CN)
                    With cmd.Parameters
                        .AddWithValue("@serial", Serial)
                    End With
                    CN.Open()
                    Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                    If dr.Read Then
                        With obj
                            ' Each column is converted implicitly to the field's type, so a DBNull
                            ' in any column throws, and the Catch below then sets HasData to
                            ' False.
                            .Amount = dr("amount")
                            .Bank = dr("bank")
                            .BankName = dr("bankname")
                            .CheckType = dr("checktype")
                            .CloseDate = dr("closedate")
                            .CloseText = dr("closetext")
                            .Coin = dr("coin")
                            .CoinRate = dr("coinrate")
                            .ManualNo = dr("manualno")
                            .PayDate = dr("paydate")
                            .Person = dr("person")
                            If dr("rejected") = 0 Then .Rejected = False Else .Rejected = True
                            .Remarks = dr("remarks")
                            .Safe = dr("safe")
                            .Serial = dr("serial")
                            .Status = dr("status")
                            .HasData = True
                        End With
                    Else
                        obj.HasData = False
                    End If
                    ' The reader is closed before the connection; on the exception path the Using
                    ' on CN closes the connection.
                    dr.Close()
                    CN.Close()
                End Using

            Catch ex As Exception
                Softex_Library_Variables_and_Routines.LogError(ex.ToString & ":: GuardAccount.GetCheckBasicDataObj")
                obj.HasData = False
            End Try
        End Using
        Return obj
    End Function

    ''' <summary>
    ''' Joins guardsview with guards on serial, so coin and coinrate come from the base table while
    ''' the other fields come from the view. Returns an object with Hasdata False when no row
    ''' matches, but Nothing on error, so callers must check both.
    ''' </summary>
    Public Shared Function GetGuardBasicData(ByVal GuardSerial As Integer) As ObjGuardBasicData
        Using CN As New SqlClient.SqlConnection(SharedFunctions.GetConStr())
            Try
                Dim tmp As New ObjGuardBasicData
                Using cmd As New SqlClient.SqlCommand("select gv.code,gv.movedate,gv.safename,gv.movetext,gv.movename,gv.sidename,gv.gtype,gv.movecode,gv.amount,g.coin,g.coinrate from guardsview as gv inner join guards g on gv.serial=g.serial where gv.serial=@serial", CN)
                    With cmd.Parameters
                        .AddWithValue("@serial", GuardSerial)
                    End With
                    CN.Open()
                    Dim dr As SqlClient.SqlDataReader = cmd.ExecuteReader
                    If dr.Read Then
                        With tmp
                            .Code = dr("code")
                            .GuardType = dr("gtype")
                            .MoveCode = dr("movecode")
                            .Movedate = dr("movedate")
                            .MoveName = dr("movename")
                            .MoveText = dr("movetext")
                            .SafeName = dr("safename")
                            .SideName = dr("sidename")
                            .Amount = dr("amount")
                            .Coin = dr("coin")
                            .CoinRate = dr("coinrate")
                            .Hasdata = True
                        End With
                    Else
                        tmp.Hasdata = False
                    End If
                    dr.Close()
                    CN.Close()
                End Using
                Return tmp
            Catch ex As Exception
                Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @ GuardAccount.GetGuardBasicData")
                Return Nothing
            End Try
        End Using
    End Function
    ''' <summary>
    ''' Changes a guard's cost center on its own connection, outside any caller transaction. Returns
    ''' True even when no guard has that serial; it returns False only when an exception was caught
    ''' and logged.
    ''' </summary>
    Public Function UpdateGuardCostCenter(ByVal Serial As Integer, ByVal CC As Integer) As Boolean
        Using CN As New SqlClient.SqlConnection(ConnStr)
            Try
                Using Cmd As New SqlClient.SqlCommand("update guards set cc=@cc where serial=@serial", CN)
                    With Cmd.Parameters
                        .AddWithValue("@serial", Serial)
                        .AddWithValue("@cc", CC)
                    End With
                    CN.Open()
                    Cmd.ExecuteNonQuery()
                    CN.Close()
                End Using
                Return True
            Catch ex As Exception
                Softex_Library_Variables_and_Routines.LogError(ex.ToString)
                Return False
            End Try
        End Using
    End Function
#End Region
    ''' <summary>
    ''' Captures the connection string once, so every later call to UpdateGuardCostCenter on this
    ''' instance uses it.
    ''' </summary>
    Public Sub New()
        ConnStr = SharedFunctions.GetConStr()
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean = False        ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        If Not Me.disposedValue Then
        End If
        ' The flag is set on every call, so repeated Dispose calls do nothing further.
        Me.disposedValue = True
    End Sub

    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(ByVal disposing As Boolean) above.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
