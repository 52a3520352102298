Imports System.Data.SqlClient
Imports MC_Shared
Imports Xunit

''' <summary>
''' The ledgers of 003's accounts, each through its own code against the SQL Server stand-in: the
''' moves a test posts (in the caller's transaction where the method says InTrans), then the
''' balance or statement they must give; then the rules they rest on (a failed posting leaves
''' nothing, the delete of a cash voucher takes what it posted with it).
''' </summary>
<Collection("Lang")>
Public Class AccountLedgerTests

    ''' <summary>A money column of a statement row.</summary>
    Private Shared Function Money(ByVal R As DataRow, ByVal Col As String) As Decimal
        ' CDec fails on DBNull, so summing with this needs every statement row, the opening one
        ' included, to hold all four money columns.
        Return CDec(R(Col))
    End Function

    <Fact>
    Public Sub ClientAccount_posts_moves_and_gives_statement_and_balance()
        Start()
        Dim K As Integer = NewKey()
        ' The client starts with a balance of 500, which the statement shows as its opening row.
        Dim Client As Integer = NewClient("Client " & K, 500D, 100)
        ' Both moves are posted in one transaction: an invoice of 300 on date 110 and a cash
        ' payment of 200 on date 120.
        Posted(Function(Cn, Tr)
                   ClientAccount.AddCMoveInTrans(Client, 110, 0, 0, "invoice", 300D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0)
                   Return ClientAccount.AddCMoveInTrans(Client, 120, 0, 0, "cash", 0D, 200D, 0D, 0D, SystemEnums.EnumCmovesCodes.CashPayment, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0)
               End Function)
        Using Acc As New ClientAccount(Client)
            ' A killed debt of 50 on date 130 lowers the balance.
            Assert.True(Acc.AddKillDebtRecord(130, 50D, 0, "dead debt", 0, 0, 0, 1D))
            ' A discount in a coin is kept in local money: 10 at rate 1.5 is 15.
            Assert.True(Acc.AddDiscountRecord(131, 10D, 0, "discount", SystemEnums.EnumCmovesCodes.TaxesDiscount, 0, 0, 2, 1.5D))
            ' The discount type is the move's code.
            Assert.Equal(8D, Amount("select movecode from cmoves where client=@c and movedate=131", P("@c", Client)))
            Dim St As DataTable = Acc.GetAccountStatmentReport(105, 200)
            ' The four moves in the period, then the opening balance (500) as the last row.
            Assert.Equal(5, St.Rows.Count)
            Assert.Equal(500D, CDec(St.Rows(4)("invoices")))
            ' 500 + 300 − 200 − 50 − 15 = 535: the opening balance, the invoice, the cash, the
            ' killed debt, and the discount in local money.
            Assert.Equal(535D, St.Rows.Cast(Of DataRow).Sum(Function(R) Money(R, "invoices") - Money(R, "payments") - Money(R, "returned") - Money(R, "discount")))
            ' Opened after the kill-debt move (its other amounts 0 by default), the statement starts from the balance it left.
            Assert.Equal(535D, CDec(Acc.GetAccountStatmentReport(135, 200).Rows.Cast(Of DataRow).Single()("invoices")))
        End Using
        ' By date 115, only the opening 500 and the 300 invoice count: 800.
        Assert.Equal(800D, Amount("select dbo.GetClientBalanceOn(@c, 115)", P("@c", Client)))
        Assert.Equal(535D, Amount("select dbo.GetClientBalanceOn(@c, 200)", P("@c", Client)))
        ' The random key in the name makes the search match this client alone.
        Dim Found As DataTable = New ClientAccount(Client).SearchClients(New DataTable, "Client " & K, "", "", 0, 0, 0, 0, "", False)
        Assert.Equal(Client, CInt(Found.Rows.Cast(Of DataRow).Single()("serial")))
    End Sub

    <Fact>
    Public Sub ClientAccount_shifts_and_coin_statement_keep_the_balance_right()
        Start()
        Dim K As Integer = NewKey()
        Dim Client As Integer = NewClient("Client " & K)
        ' 100 coins at 2 and 100 coins at 3 before the period, 60 coins paid at 3 within it.
        Posted(Function(Cn, Tr)
                   ClientAccount.AddCMoveInTrans(Client, 10, 0, 0, "a", 200D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 5, 2D, Cn, Tr, 0, 0, 0)
                   ClientAccount.AddCMoveInTrans(Client, 11, 0, 0, "b", 300D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 5, 3D, Cn, Tr, 0, 0, 0)
                   Return ClientAccount.AddCMoveInTrans(Client, 20, 0, 0, "c", 0D, 180D, 0D, 0D, SystemEnums.EnumCmovesCodes.CashPayment, 0, 0, 0, 0, 0, 5, 3D, Cn, Tr, 0, 0, 0)
               End Function)
        Using Acc As New ClientAccount(Client)
            ' For coin 5 over 15..30, the only move in the period is the payment of 180 at 3, i.e.
            ' 60 coins. The opening row sums the earlier 100 + 100 coins.
            Dim Coin As DataTable = Acc.GetAccountCoinStatmentReport(15, 30, False, 5)
            Assert.Equal(2, Coin.Rows.Count)
            Assert.Equal(60D, CDec(Coin.Rows(0)("payments")))
            ' The opening coin amount is compared after rounding to two places.
            Assert.Equal(200D, Math.Round(CDec(Coin.Rows(1)("invoices")), 2))
            ' A shift of 40 paid from one invoice to another leaves the balance as it was, and the
            ' two moves, grouped on the first, are out of the statement unless asked for.
            Assert.True(Acc.AddInternalBalanceShift(25, "shift", 0D, 40D, 0D, 0D, 901, 0, 902, 0, 0, 1D))
            ' 200 + 300 − 180 = 320 on date 30: the shift of 40 does not change it.
            Assert.Equal(320D, Amount("select dbo.GetClientBalanceOn(@c, 30)", P("@c", Client)))
            ' Rows with a movedate are moves and the row without one is the opening balance.
            ' Without the flag only the cash payment shows; with True the two shift moves join it,
            ' giving 3.
            Assert.Equal(1, Acc.GetAccountStatmentReport(15, 30).Rows.Cast(Of DataRow).Count(Function(R) Not IsDBNull(R("movedate"))))
            Assert.Equal(3, Acc.GetAccountStatmentReport(15, 30, True).Rows.Cast(Of DataRow).Count(Function(R) Not IsDBNull(R("movedate"))))
            ' Both moves of the shift share a single groupkey.
            Assert.Equal(1, CInt(Scalar("select count(distinct groupkey) from cmoves where client=@c and movecode=@m", P("@c", Client), P("@m", SystemEnums.EnumCmovesCodes.InternalBalanceShif_Same_Client))))
        End Using
    End Sub

    <Fact>
    Public Sub A_posting_that_fails_in_the_callers_transaction_leaves_nothing()
        Start()
        Dim K As Integer = NewKey(), Client As Integer = 0
        Using Cn As New SqlConnection(ConStr())
            Cn.Open()
            Dim Tr As SqlTransaction = Cn.BeginTransaction
            Try
                ' The client is added inside the caller's transaction, so its serial is known
                ' before anything is committed.
                Client = ClientAccount.AddNewClientInTrans("Client " & K, "", "", "", "", "", 0, 0, 0, 0, 0, SystemEnums.EnumClientPaymentType.Cash_Payment, 0, 0D,
                                                           New SoftexEngine.OptionalParameters.OptionalDecimal(True, 70D), New SoftexEngine.OptionalParameters.OptionalInteger(True, 5),
                                                           0, 1D, SystemEnums.EnumStatus.Active, Tr, "", "", "", 0, User, "")
                ' A move for no client is refused, and the caller rolls its whole posting back.
                ClientAccount.AddCMoveInTrans(0, 6, 0, 0, "x", 1D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0)
                Tr.Commit()
            Catch ex As Exception
                ' The refused move throws, and rolling back here undoes the client added earlier
                ' in the same transaction.
                Tr.Rollback()
            End Try
        End Using
        ' A serial was handed out, yet no client row survives the rollback.
        Assert.NotEqual(0, Client)
        Assert.Equal(0, CInt(Scalar("select count(*) from clients where name=@n", P("@n", "Client " & K))))
        ' No move with 70 on date 5, from the optional values given to the add, is left for the
        ' client either.
        Assert.Equal(0, CInt(Scalar("select count(*) from cmoves where client=@c and movedate=5 and invoices=70", P("@c", Client))))
    End Sub

    <Fact>
    Public Sub SupplierAccount_adds_a_supplier_posts_and_gives_statement_and_balance()
        Start()
        Dim K As Integer = NewKey()
        ' The result is an OptionalInteger: Enabled reports success and Value holds the new
        ' serial. K is passed in the accounting-code position, as the check on AccountingCode
        ' confirms.
        Dim Added As SoftexEngine.OptionalParameters.OptionalInteger = SupplierAccount.AddSupplierAccount("Supplier " & K, "1", "", "", "addr", "person", SystemEnums.EnumStatus.Active, 0, K, 50, 1000D)
        Assert.True(Added.Enabled)
        Dim Supplier As Integer = Added.Value
        Posted(Function(Cn, Tr) SupplierAccount.AddSuppMoveInTrans(Supplier, 60, 0, 0, "paid", 0D, 400D, 0D, 0D, 0, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0))
        Using Acc As New SupplierAccount(Supplier)
            Assert.Equal("Supplier " & K, Acc.BasicData.Name)
            Assert.Equal(K, Acc.BasicData.AccountingCode)
            ' For 55..70, the statement has the payment of 400, then the opening row of 1000.
            Dim St As DataTable = Acc.GetAccountStatmentReport(55, 70, False, False, False)
            Assert.Equal(2, St.Rows.Count)
            Assert.Equal(400D, CDec(St.Rows(0)("payments")))
            Assert.Equal(1000D, CDec(St.Rows(1)("invoices")))
            ' A return shifted to another invoice counts against that invoice's source document.
            Dim ToSource As Integer = NewKey()
            Assert.True(Acc.AddInternalBalanceShift(80, "shift", 0D, 0D, 0D, 30D, 901, 0, 902, ToSource, 0, 1D))
            ' The return of 30 is counted against ToSource, the target invoice's source document.
            Assert.Equal(30D, Amount("select dbo.getinvoicereturn(@d)", P("@d", ToSource)))
        End Using
        ' 1000 − 400 = 600 on date 70.
        Assert.Equal(600D, Amount("select dbo.GetSupplierBalanceOn(@s, 70)", P("@s", Supplier)))
        ' A supplier added as not active is kept so.
        Dim Idle As Integer = SupplierAccount.AddSupplierAccount("Idle " & K, "", "", "", "", "", SystemEnums.EnumStatus.Not_Active, 0, K, 0, 0D).Value
        ' Not_Active is stored as status 0.
        Assert.Equal(0, CInt(Scalar("select status from suppliers where serial=@s", P("@s", Idle))))
        ' The name lookup takes the connection string explicitly and returns the serial added
        ' above.
        Assert.Equal(Supplier, SupplierAccount.GetSupplierID_ViaName("Supplier " & K, ConStr()))
    End Sub

    <Fact>
    Public Sub SafeAccount_posts_cash_in_and_out_and_gives_balance_and_codes()
        Start()
        Dim Safe As Integer = NewKey()
        ' The next in-code is read inside the same transaction. For a new safe it is 1, as checked
        ' on the record below.
        Dim InMove As Integer = Posted(Function(Cn, Tr) SafeAccount.AddSafeMoveInTrans(0, Safe, 10, 100D, 0D, User, "in", 1, 0, 0,
                                                                                        SafeAccount.GetNextSafeMoveCodeInTrans(SafeAccount.EnumSafeMoveDirection.InDocument, Cn, Tr, Safe),
                                                                                        0, 0, "", 0, 0, 0, 1D, Cn, Tr, 0, 0, 0, "", ""))
        ' The out move is given code 1 directly.
        Posted(Function(Cn, Tr) SafeAccount.AddSafeMoveInTrans(0, Safe, 11, 0D, 30D, User, "out", 0, 0, 0, 1, 0, 0, "", 0, 0, 0, 1D, Cn, Tr, 0, 0, 0, "", ""))
        Using Acc As New SafeAccount(Safe)
            ' 100 in − 30 out = 70.
            Assert.Equal(70D, Acc.Balance)
            Assert.Equal("in", Acc.GetSafeMoveRecordObj(InMove).movetext)
            Assert.Equal(1, Acc.GetSafeMoveRecordObj(InMove).code)
        End Using
        ' Each direction already has one move numbered 1, so both next codes are 2.
        Assert.Equal(2, SafeAccount.GetNextSafeMoveCode(SafeAccount.EnumSafeMoveDirection.InDocument, Safe))
        Assert.Equal(2, SafeAccount.GetNextSafeMoveCode(SafeAccount.EnumSafeMoveDirection.OutDocument, Safe))
    End Sub

    <Fact>
    Public Sub Deleting_a_cash_voucher_takes_what_it_posted_with_it()
        Start()
        Dim K As Integer = NewKey()
        Dim Safe As Integer = NewKey(), Client As Integer = NewClient("Client " & K, 0D)
        ' The sales invoice of 90 is tied to the client.
        Dim Doc As Integer = NewDocument(SystemEnums.EnumDocTypes.Sales_Invoice, 40, NewKey(), Client, 90D)
        Dim Voucher As Integer = Posted(Function(Cn, Tr)
                                            ' One voucher S: its client, bank and expense moves
                                            ' all point to it through their safemove column, and
                                            ' the invoice is set to point to it too.
                                            Dim S As Integer = SafeAccount.AddSafeMoveInTrans(0, Safe, 41, 90D, 0D, User, "paid", 1, SystemEnums.EnumSafeMovesCodes.Clients, Client, 1, 0, 0, "", 0, 0, 0, 1D, Cn, Tr, 0, 0, 0, "", "")
                                            ClientAccount.AddCMoveInTrans(Client, 41, Doc, S, "paid", 0D, 90D, 0D, 0D, SystemEnums.EnumCmovesCodes.CashPayment, 0, 0, 0, 0, 0, 0, 1D, Cn, Tr, 0, 0, 0)
                                            BankAccount.AddBankMoveInTrans(NewKey(), 41, "deposit", 90D, 0D, S, 0, User, SystemEnums.EnumBankMovesCodes.Cash_WithDrawals_and_Deposits, 0, 0, "", "", 0, 0, 1D, Cn, Tr, 0, 0)
                                            EtypeAccount.AddExpenseRecordinTrans(K, 41, 5D, "fee", S, 0, 0, 0, 0, Cn, Tr, 0, 1D, 0, 0, 0, 0)
                                            Using Cmd As New SqlCommand("update documents set safemove=@s where serial=@d", Cn, Tr)
                                                Cmd.Parameters.AddWithValue("@s", S)
                                                Cmd.Parameters.AddWithValue("@d", Doc)
                                                Cmd.ExecuteNonQuery()
                                            End Using
                                            Return S
                                        End Function)
        ' The voucher's cash move of 90 leaves the invoice fully paid.
        Assert.Equal(0D, Amount("select dbo.getinvoiceunpaid(@d)", P("@d", Doc)))
        ' The last argument is the reason kept in the user log for the delete.
        Assert.True(SafeAccount.DeleteSafeMove(Voucher, SystemEnums.EnumSafeMovesCodes.Clients, User, Nothing, True, True, "wrong amount"))
        For Each T As String In {"safemoves where serial", "cmoves where safemove", "bankmoves where safemove", "expenses where safemove"}
            ' Each entry completes "select count(*) from … =@s" for one table and its voucher
            ' column.
            Assert.Equal(0, CInt(Scalar("select count(*) from " & T & "=@s", P("@s", Voucher))))
        Next
        ' The invoice stays, unpaid again and no longer tied to the voucher; the log keeps why.
        Assert.Equal(0, CInt(Scalar("select safemove from documents where serial=@d", P("@d", Doc))))
        ' Removing the cash move makes the full 90 unpaid again.
        Assert.Equal(90D, Amount("select dbo.getinvoiceunpaid(@d)", P("@d", Doc)))
        Assert.Equal("wrong amount", CStr(Scalar("select userremarks from mcuserslogs where sidecode=@s and entitytype=@e", P("@s", Voucher), P("@e", SystemEnums.EnumEntityType.SafeMoves_Vouchers))))
    End Sub

    <Fact>
    Public Sub BankAccount_posts_moves_and_gives_balance_per_coin_and_the_vouchers_expenses()
        Start()
        Dim Bank As Integer = NewKey(), K As Integer = NewKey()
        Dim InMove As Integer = Posted(Function(Cn, Tr)
                                           ' 1000 in coin 2 at rate 4 is 1000 / 4 = 250 coins. The
                                           ' 200 out move is in coin 0 at rate 1.
                                           Dim M As Integer = BankAccount.AddBankMoveInTrans(Bank, 10, "in", 1000D, 0D, 0, 0, User, SystemEnums.EnumBankMovesCodes.Client_Payment, 0, 0, "", "", 0, 2, 4D, Cn, Tr, 0, 0)
                                           BankAccount.AddBankMoveInTrans(Bank, 11, "out", 0D, 200D, 0, 0, User, SystemEnums.EnumBankMovesCodes.BankExpenses, 0, 0, "", "", 0, 0, 1D, Cn, Tr, 0, 0)
                                           ' The expense is linked to the in move M through its
                                           ' bank-move position, which is how the related-moves
                                           ' lookup finds it.
                                           EtypeAccount.AddExpenseRecordinTrans(K, 11, 200D, "bank fee", 0, M, 0, 0, 0, Cn, Tr, 0, 1D, 0, 0, 0, 0)
                                           Return M
                                       End Function)
        Using Acc As New BankAccount(Bank)
            ' 1000 − 200 = 800 in local money.
            Assert.Equal(800D, Acc.Balance)
            Dim Coins As DataTable = Acc.GetAllCoinsBalancesReport("b")
            ' The coin table has one row per coin. Coin 2 holds 250, and coin 0 holds only the
            ' −200 out move.
            Assert.Equal(250D, CDec(Coins.Select("coin=2")(0)("b")))
            Assert.Equal(-200D, CDec(Coins.Select("coin=0")(0)("b")))
        End Using
        Dim Related As DataSet = BankAccount.GetRelatedDebitMoves_BankInVoucher(InMove, True, False)
        Assert.Equal(K, CInt(Related.Tables(0).Rows.Cast(Of DataRow).Single()("etype")))
    End Sub

    <Fact>
    Public Sub GuardAccount_keeps_a_voucher_with_its_cheques_and_their_status()
        Start()
        Dim Safe As Integer = InsertRow("Safes", "Name", "Safe " & NewKey(), "Status", 1)
        ' The next code is read before posting, so it must grow by one once the voucher is saved.
        Dim Code As Integer = GuardAccount.GetNextCode_WithoutExceptionHandling(SystemEnums.EnumGuardTypes.Rec_guardin)
        Dim Checks As New List(Of Integer)
        Dim Guard As Integer = Posted(Function(Cn, Tr)
                                          Dim G As Integer = GuardAccount.AddNewGuardinTrans(50, SystemEnums.EnumGuardTypes.Rec_guardin, Code, SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks, 1, "client", "payment", "cheques", Safe, 0, 0, Cn, Tr, 0, 0D)
                                          For Each Pay As Integer In {70, 60}
                                              ' Two receivable cheques: 700 paid on date 70 (M70)
                                              ' and 600 on date 60 (M60), both linked to the
                                              ' voucher G.
                                              Dim C As Integer = GuardAccount.AddNewCheckRecordinTrans(Pay, Pay * 10D, "client", "bank", SystemEnums.EnumCheckStatus.In_safe, SystemEnums.EnumCheckType.Recievable, "M" & Pay, Safe, Cn, Tr, 0, 0D, 0)
                                              GuardAccount.AddGuardCheck_Link_RecordinTrans(G, C, Cn, Tr)
                                              Checks.Add(C)
                                          Next
                                          Return G
                                      End Function)
        Assert.Equal(Code + 1, GuardAccount.GetNextCode_WithoutExceptionHandling(SystemEnums.EnumGuardTypes.Rec_guardin))
        Dim Listed As DataTable = GuardAccount.GetGuardChecksDataTable(Guard)
        ' The listing does not follow the order the cheques were added: M60 comes first.
        Assert.Equal({"M60", "M70"}, Listed.Rows.Cast(Of DataRow).Select(Function(R) CStr(R("manualno"))).ToArray)
        Dim Basic As GuardAccount.ObjGuardBasicData = GuardAccount.GetGuardBasicData(Guard)
        ' 700 + 600 = 1300 at rate 1.
        Assert.Equal(1300D, Basic.Amount)
        Assert.Equal(1D, Basic.CoinRate)
        ' A voucher with no safe (safe 0) has a blank safe name.
        Dim NoSafe As Integer = Posted(Function(Cn, Tr) GuardAccount.AddNewGuardinTrans(50, SystemEnums.EnumGuardTypes.Rec_guardin, Code + 1, 1, 1, "client", "payment", "no safe", 0, 0, 0, Cn, Tr, 0, 0D))
        Assert.Equal("", GuardAccount.GetGuardBasicData(NoSafe).SafeName)
        Posted(Function(Cn, Tr)
                   ' The first cheque gets a new status, close date 80 and a close text in the
                   ' caller's transaction.
                   GuardAccount.UpdateCheckStatusinTrans(Checks(0), 2, 80, "collected", Cn, Tr)
                   Return 0
               End Function)
        Assert.Equal("collected", GuardAccount.GetCheckBasicDataObj(Checks(0)).CloseText)
        Dim InSafe As DataTable = GuardAccount.GetChecksData(SystemEnums.EnumCheckType.Recievable, 0, Safe, SystemEnums.EnumCheckStatus.In_safe, New DataStructures.ObjDateFilter, New DataStructures.ObjDateFilter,
                                                             New SoftexEngine.OptionalParameters.OptionalInteger(False, 0), 0)
        ' Only the second cheque is still In_safe, so the update moved the first one out.
        Assert.Equal(Checks(1), CInt(InSafe.Rows.Cast(Of DataRow).Single()("serial")))
        ' By pay date (60 of 55..65) and by close date (80 of 75..85), whatever their status.
        Dim ByDates = Function(Pay As DataStructures.ObjDateFilter, Closed As DataStructures.ObjDateFilter) CInt(GuardAccount.GetChecksData(SystemEnums.EnumCheckType.Recievable, 0, Safe, SystemEnums.EnumCheckStatus.ShowAll, Pay, Closed,
                                                             New SoftexEngine.OptionalParameters.OptionalInteger(False, 0), 0).Rows.Cast(Of DataRow).Single()("serial"))
        ' ShowAll ignores status: only cheque 60 falls in the pay range 55..65.
        Assert.Equal(Checks(1), ByDates(New DataStructures.ObjDateFilter(True, 55, 65), New DataStructures.ObjDateFilter))
        ' Only the first cheque has a close date, 80, which falls in 75..85.
        Assert.Equal(Checks(0), ByDates(New DataStructures.ObjDateFilter, New DataStructures.ObjDateFilter(True, 75, 85)))
        ' A cheque in a foreign coin without a rate is refused before anything is written.
        Assert.ThrowsAny(Of Exception)(Sub() Posted(Function(Cn, Tr) GuardAccount.AddNewCheckRecordinTrans(1, 1D, "", "", 0, 1, "", Safe, Cn, Tr, 3, 0D, 0)))
    End Sub

    <Fact>
    Public Sub Drawings_expenses_income_and_loans_are_posted_and_summed()
        Start()
        Dim K As Integer = NewKey()
        Posted(Function(Cn, Tr)
                   DrawerAccount.AddDrawingsinTrans(K, 10, "in", 0, 0, 0, 0, 100D, 0D, SystemEnums.EnumDrawingsMoveCodes.Starting_Balance, 0, 0, 1D, Cn, Tr)
                   DrawerAccount.AddDrawingsinTrans(K, 11, "out", 0, 0, 0, 0, 0D, 30D, 1, 0, 0, 1D, Cn, Tr)
                   ItypeAccount.AddIncomeRecordinTrans(K, 10, 40D, "rent", 0, 0, 0, 0, 0, Cn, Tr, 0, 1D, 0, 0)
                   ItypeAccount.AddIncomeRecordinTrans(K, 12, 60.5D, "rent", 0, 0, 0, 0, 0, Cn, Tr, 0, 1.25D, 0, 0)
                   LoanAccount.AddLoanMoveinTrans(K, 10, " loan ", 0, 500D, 0D, SystemEnums.EnumLoans_and_Cares_MoveCodes.Starting_Balance, 0, Cn, Tr)
                   LoanAccount.AddLoanMoveinTrans(K, 11, "back", 0, 0D, 120D, 1, 0, Cn, Tr)
                   Return 0
               End Function)
        ' Drawings: 100 deposited − 30 withdrawn = 70.
        Assert.Equal(70D, Amount("select sum(deposits-withdrawals) from drawings where drawer=@k", P("@k", K)))
        ' Loan: 500 lent − 120 paid back = 380.
        Assert.Equal(380D, Amount("select sum(loan-payment) from loanmoves where loancode=@k", P("@k", K)))
        ' The loan text " loan " is stored trimmed.
        Assert.Equal("loan", CStr(Scalar("select movetext from loanmoves where loancode=@k and loan<>0", P("@k", K))))
        Using Acc As New ItypeAccount(K)
            Dim Rows As DataTable = Acc.GetIncomeTransactionsDataTable(New List(Of ItypeAccount.EnumColumns) From {ItypeAccount.EnumColumns.amount, ItypeAccount.EnumColumns.movedate},
                                                                       New List(Of ItypeAccount.Criteria) From {New ItypeAccount.Criteria(ItypeAccount.EnumColumns.itype, ItypeAccount.EnumDataType.Int, K, ItypeAccount.EnumOperation.Equal)},
                                                                       0, New List(Of ItypeAccount.SortColumn) From {New ItypeAccount.SortColumn(ItypeAccount.EnumColumns.movedate, True)})
            ' The True flag sorts by movedate descending: 12, then 10.
            Assert.Equal({12, 10}, Rows.Rows.Cast(Of DataRow).Select(Function(R) CInt(R("movedate"))).ToArray)
            ' A date filter: the moves kept before tomorrow.
            Assert.Equal(2, Acc.GetIncomeTransactionsDataTable(New List(Of ItypeAccount.EnumColumns) From {ItypeAccount.EnumColumns.amount},
                                                               New List(Of ItypeAccount.Criteria) From {New ItypeAccount.Criteria(ItypeAccount.EnumColumns.itype, ItypeAccount.EnumDataType.Int, K, ItypeAccount.EnumOperation.Equal),
                                                                                                        New ItypeAccount.Criteria(ItypeAccount.EnumColumns.servernow, ItypeAccount.EnumDataType.Date_, Now.AddDays(1), ItypeAccount.EnumOperation.LessThan)}).Rows.Count)
            ' The summary for 10..11 takes only the 40 on date 10; the 60.5 on date 12 falls
            ' outside.
            Assert.Equal(40D, CDec(Acc.GetAllIncomeSummaryReport(10, 11).Select("itype=" & K)(0)("b")))
            Dim Income As ItypeAccount.ObjIncomeRecord = Acc.GetIncomeRecordDataObj(CInt(Scalar("select serial from income where itype=@k and movedate=12", P("@k", K))))
            ' The record returns the amount and coin rate as they were posted.
            Assert.Equal({60.5D, 1.25D}, New Decimal() {Income.amount, Income.coinrate})
        End Using
    End Sub

    <Fact>
    Public Sub An_expense_voucher_is_posted_over_expense_types_and_deleted_with_its_lines()
        Start()
        ' A Parent of 0 makes this a top-level type; the child row points to it, which makes
        ' HasChildren true.
        Dim Parent As Integer = InsertRow("etypes", "Name", "parent " & NewKey(), "Parent", 0)
        InsertRow("etypes", "Name", "child " & NewKey(), "Parent", Parent)
        Using E As New EtypeAccount(Parent)
            Assert.True(E.HasChildren)
        End Using
        Dim ExpMove As Integer = Posted(Function(Cn, Tr)
                                            ' The voucher of 50 is split into lines of 30 and 20,
                                            ' each pointing to M.
                                            Dim M As Integer = EtypeAccount.AddExpMoveRecordinTrans(20, 50D, "fees", Parent, 50D, 0, 0, Cn, Tr)
                                            EtypeAccount.AddExpenseRecordinTrans(Parent, 20, 30D, "a", 0, 0, 0, M, 0, Cn, Tr, 0, 1D, 0, 0, 0, 0)
                                            EtypeAccount.AddExpenseRecordinTrans(Parent, 20, 20D, "b", 0, 0, 0, M, 0, Cn, Tr, 0, 1D, 0, 0, 0, 0)
                                            Return M
                                        End Function)
        ' 30 + 20 = 50, matching the voucher.
        Assert.Equal(50D, Amount("select sum(amount) from expenses where expmove=@m", P("@m", ExpMove)))
        ' DeleteExpMove must remove both the voucher and its lines.
        Assert.True(MCDeleteCode.DeleteExpMove(ExpMove))
        Assert.Equal(0, CInt(Scalar("select (select count(*) from expenses where expmove=@m)+(select count(*) from expmoves where serial=@m)", P("@m", ExpMove))))
    End Sub

    <Fact>
    Public Sub StationAccount_gives_the_statement_with_the_opening_balance()
        Start()
        Dim Station As Integer = NewKey()
        ' Three station moves are written directly: 400 sent on 5, 150 back on 15, and 99 on 25,
        ' after the period.
        InsertRow("stationmoves", "Station", Station, "Movedate", 5, "Movetext", "sent", "Invoices", 400D, "Payments", 0D, "Returned", 0D, "Discount", 0D)
        InsertRow("stationmoves", "Station", Station, "Movedate", 15, "Movetext", "back", "Invoices", 0D, "Payments", 0D, "Returned", 150D, "Discount", 0D)
        InsertRow("stationmoves", "Station", Station, "Movedate", 25, "Movetext", "later", "Invoices", 99D, "Payments", 0D, "Returned", 0D, "Discount", 0D)
        Using Acc As New StationAccount(Station)
            ' For 10..20, the statement has the return on 15, then an opening row of 400 from the
            ' move on 5. The move on 25 falls outside.
            Dim St As DataTable = Acc.GetAccountStatmentReport(10, 20)
            Assert.Equal(2, St.Rows.Count)
            Assert.Equal(150D, CDec(St.Rows(0)("returned")))
            Assert.Equal(400D, CDec(St.Rows(1)("invoices")))
        End Using
        ' 400 − 150 = 250 on date 20; the 99 on date 25 is not yet counted.
        Assert.Equal(250D, Amount("select dbo.GetStationBalanceOn(@s, 20)", P("@s", Station)))
    End Sub

    <Fact>
    Public Sub Small_modules_log_a_pos_deletion_and_give_a_workers_leave_balance()
        Start()
        Dim K As Integer = NewKey()
        ' The last argument is stored as the price of the deleted item.
        Assert.Equal(SystemEnums.Result.Success, POSSharedCode.SaveLog(1, "super", 2, "cashier", K, 1.5, 4.25))
        Assert.Equal(4.25D, Amount("select price from posdeletelog where item=@k", P("@k", K)))
        Dim Annual As Integer = InsertRow("holidays", "Name", "annual " & K, "Fromcredit", 1)
        Dim Sick As Integer = InsertRow("holidays", "Name", "sick " & K, "Fromcredit", 0)
        InsertRow("workersholidaysstock", "Worker", K, "Movedate", 1, "Days", 21D)
        InsertRow("workersvacancies", "Worker", K, "Holiday", Annual, "Days", 5D)
        InsertRow("workersvacancies", "Worker", K, "Holiday", Sick, "Days", 2D)
        ' Stock of 21 minus the 5 days of the holiday drawn from credit (Fromcredit 1) gives 16.
        ' The 2 sick days (Fromcredit 0) are not taken off.
        Assert.Equal(16, PayrollSharedCode.GetWorkerHolidayStockBalance(K))
    End Sub

End Class
