Imports System.Data.SqlClient
Imports MC_Shared
Imports Xunit

''' <summary>
''' The DAOs' own jobs beyond keeping their rows, one test each, through the DAOs' own code
''' against the stand-in. They use the session (StartupRoutines.DB, setup
''' keys, the lookup caches), so they run in the "Lang" collection with the other tests that do.
''' </summary>
<Collection("Lang")>
Public Class DaoJobTests

    ''' <summary>
    ''' xUnit builds a new instance for each test, so every test points StartupRoutines.DB at the
    ''' configured database. The setup keys are loaded only the first time.
    ''' </summary>
    Public Sub New()
        HostSession()
    End Sub

    ''' <summary>
    ''' Counts the rows of Table whose Where column equals Value. The table and column names go into
    ''' the text, and only the value is a parameter.
    ''' </summary>
    Private Shared Function Count(ByVal Table As String, ByVal Where As String, ByVal Value As Integer) As Integer
        Return CInt(Scalar("select count(*) from [" & Table & "] where " & Where & "=@v", New SqlParameter("@v", Value)))
    End Function

    <Fact>
    Public Sub Bankmoves_DeleteBankMoveVoucher_deletes_the_voucher_its_postings_and_logs_why()
        Dim K As Integer = NewKey()
        Dim Check As Integer
        Using C As New Checks_DAO(ConStr, DBName)
            ' Saves a cheque of 300, which the voucher below collects.
            Check = Added(C.SaveData(0, 45100, 300D, "payer", "bank", 2, 0, 1, "", "M" & K, 0, K, "closed", 45050, 0, 1D))
        End Using
        Using D As New Bankmoves_DAO(ConStr, DBName)
            ' A voucher collecting a cheque into the account, with a posting in every ledger.
            Dim V As Integer = Added(D.SaveData(0, 45050, "collect", K, 300D, 0D, 0, 0, 1, SystemEnums.EnumBankMovesCodes.CollectingChecksintoAccount, Check, 5, "side", "move", 0, 0, 0, 1D, 0))
            Using M As New Cmoves_DAO(ConStr, DBName)
                ' Adds one posting each in Cmoves, Suppmoves and Income, all pointing at V.
                Added(M.SaveData(0, 45050, 5, 0, 0, "", 0D, 300D, 0D, 0D, 3, 0, V, 0, 0, 0, Now, 0, 0, 1D, 0, 0, 1))
            End Using
            Using M As New Suppmoves_DAO(ConStr, DBName)
                Added(M.SaveData(0, 45050, 5, 0, 0, "", 0D, 10D, 0D, 0D, 1, 0, V, 0, 0, 0, 0, 0, 1D, 0, 0, 1))
            End Using
            Using M As New Income_DAO(ConStr, DBName)
                Added(M.SaveData(0, 45050, 1, "", 0, 0, V, 5D, 0, 1D, 0, 0, 0, 0))
            End Using
            ' The expenses and treemoves rows are inserted directly with Bankmove = V.
            InsertRow("expenses", "Bankmove", V, "Amount", 2D)
            InsertRow("treemoves", "Bankmove", V, "Debit", 2D)
            ' This row has another Bankmove value, so the delete must leave it in place.
            Dim Kept As Integer = InsertRow("expenses", "Bankmove", V + 1000000, "Amount", 2D)

            ' The delete reason goes into the user log as the remark the last assertion searches
            ' for.
            Assert.True(D.DeleteBankMoveVoucher(V, True, 1, DeleteReason_:="entered twice " & K))

            ' None of the tables that held a posting of V has any left.
            For Each T As String In {"Cmoves", "Suppmoves", "Income", "expenses", "treemoves"}
                Assert.Equal(0, Count(T, "Bankmove", V))
            Next
            Assert.Equal(0, Count("Bankmoves", "Serial", V))
            Assert.Equal(1, Count("expenses", "Serial", Kept))
            ' The cheque it collected is back under collection, and the log says why (money came in: unClear).
            Assert.Equal(CInt(SystemEnums.EnumCheckStatus.Under_Collection_in_Bank), CInt(Scalar("select status from checks where serial=@s", New SqlParameter("@s", Check))))
            Assert.Equal(CInt(MCUsersLogs_DAO.EnumActionReason.unClear), CInt(Scalar("select actiontype from MCUsersLogs where sidecode=@s and userremarks=@r", New SqlParameter("@s", V), New SqlParameter("@r", "entered twice " & K))))
        End Using
    End Sub

    <Fact>
    Public Sub Bankmoves_DeleteBankMoveVoucher_takes_the_other_side_of_a_transfer_with_it()
        Dim K As Integer = NewKey()
        Using D As New Bankmoves_DAO(ConStr, DBName)
            Dim Out_ As Integer = Added(D.SaveData(0, 45050, "to", K, 0D, 100D, 0, 0, 1, SystemEnums.EnumBankMovesCodes.BankTransfers, 0, 0, "", "", 0, 0, 0, 1D, 0))
            Dim In_ As Integer = Added(D.SaveData(0, 45050, "from", K + 1, 100D, 0D, 0, 0, 1, SystemEnums.EnumBankMovesCodes.BankTransfers, 0, 0, "", "", 0, 0, 0, 1D, 0))
            ' The link row ties the outgoing side (t1) to the incoming side (t2), both in
            ' bankmoves.
            InsertRow("acctranslinks", "t1name", "bankmoves", "t1serial", Out_, "t2name", "bankmoves", "t2serial", In_, "data1", "swift", "data2", "swift")
            ' Deleting only the outgoing side also deletes the incoming one, which is found
            ' through the link.
            Assert.True(D.DeleteBankMoveVoucher(Out_, True, 1))
            Assert.Equal(0, Count("Bankmoves", "Serial", In_))
        End Using
    End Sub

    <Fact>
    Public Sub Banks_UserCanDeleteBankAccount_only_without_moves_or_cheques()
        Dim K As Integer = NewKey()
        Using D As New Banks_DAO(ConStr, DBName)
            Dim Bank As Integer = Added(D.SaveData(0, "bank " & K, "", "", "", "", "", "", 1, 1, 1))
            ' A new bank with no cheques may be deleted, but a single Checks row naming it is
            ' enough to refuse.
            Assert.True(D.UserCanDeleteBankAccount(Bank))
            InsertRow("Checks", "Bank", Bank, "Amount", 1D)
            Assert.False(D.UserCanDeleteBankAccount(Bank))
        End Using
    End Sub

    <Fact>
    Public Sub Clients_gives_a_clients_balance_and_statistics()
        Dim K As Integer = NewKey()
        Dim Client As Integer = InsertRow("Clients", "Name", "client " & K, "Status", 1)
        ' Two sales invoices: 100 on day 45010, paid 60 in cash (45020) and 40 by cheques (45030);
        ' 50 on day 45015, unpaid. Three item lines of two items.
        Dim Doc1, Doc2 As Integer
        Using D As New Documents_DAO(ConStr, DBName)
            Doc1 = Added(D.SaveData(0, 45010, K, SystemEnums.EnumDocTypes.Sales_Invoice, 0, Client, 100D, 0D, 0D, 0D, "", 1, "", 0, 0, 1, 0, Now, 0, 0D, 0D, 45010, 0, 0D, 0, 0, 0, 1D, 0, 0, "", "", 0D, 0, 0, 0D))
            Doc2 = Added(D.SaveData(0, 45015, K + 1, SystemEnums.EnumDocTypes.Sales_Invoice, 0, Client, 50D, 0D, 0D, 0D, "", 1, "", 0, 0, 1, 0, Now, 0, 0D, 0D, 45015, 0, 0D, 0, 0, 0, 1D, 0, 0, "", "", 0D, 0, 0, 0D))
        End Using
        ' Items 1 and 2 go on Doc1 and item 1 again on Doc2, giving two different items across
        ' three lines.
        InsertRow("Itemmoves", "Document", Doc1, "Itemcode", 1, "Qtyout", 1D)
        InsertRow("Itemmoves", "Document", Doc1, "Itemcode", 2, "Qtyout", 1D)
        InsertRow("Itemmoves", "Document", Doc2, "Itemcode", 1, "Qtyout", 1D)
        Using M As New Cmoves_DAO(ConStr, DBName)
            ' The two sales postings put 100 and 50 on the client's account, and the two payments
            ' take off 60 and 40.
            Added(M.SaveData(0, 45010, Client, Doc1, 0, "", 100D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, Now, 0, 0, 1D, 0, 0, 1))
            Added(M.SaveData(0, 45015, Client, Doc2, 0, "", 50D, 0D, 0D, 0D, SystemEnums.EnumCmovesCodes.SalesDocument, 0, 0, 0, 0, 0, Now, 0, 0, 1D, 0, 0, 1))
            Added(M.SaveData(0, 45020, Client, Doc1, 1, "", 0D, 60D, 0D, 0D, SystemEnums.EnumCmovesCodes.CashPayment, 0, 0, 0, 0, 0, Now, 0, 0, 1D, 0, 0, 1))
            Added(M.SaveData(0, 45030, Client, Doc1, 0, "", 0D, 40D, 0D, 0D, SystemEnums.EnumCmovesCodes.ChecksPayments, 0, 0, 0, 0, 0, Now, 0, 0, 1D, 0, 0, 1))
        End Using
        Using D As New Clients_DAO(ConStr, DBName)
            ' Counts distinct items: item 1 twice and item 2 once give 2.
            Assert.Equal(2, D.GetDifferentItemsCountSold_NoExceptionHandling(Client, 45000, 45100))
            ' The range filter is built with False, and the stats span every date, as the first
            ' and last dates asserted show.
            Dim Stats As Clients_DAO.AccountStatsDates_DataObj = D.GetAccountStats_DatesSummary_WithExceptionHandling(New DataStructures.ObjRangeFilter(False, 0, 0), Client)
            Assert.Equal({45010, 45015, 2, 45020, 45030, 2}, {Stats.FirstSaleDate, Stats.LastSaleDate, Stats.SalesDocCount, Stats.FirstPaymentDate, Stats.LastPaymentDate, Stats.PaymentsCount})
            ' The average of the two invoices is (100 + 50) / 2 = 75.
            Assert.Equal(75D, Stats.SalesDocAverage)
            Dim Payments As Clients_DAO.ClientPaymentAnalysis_DataObj = D.GetClientPaymentsAnalysis_WithExceptionHandling(Client, 45000, 45100)
            ' Cash is 60 from the CashPayment move and receivables 40 from the ChecksPayments
            ' move. No other payment exists, so the remaining figure is 0.
            Assert.Equal({60D, 40D, 0D}, {Payments.CashPayment, Payments.RecievablesPayments, Payments.OtherPayments})
            ' Only the settled invoice counts: paid in full 20 days after it.
            Assert.Equal(20D, D.GetInvoicesPaymentDurationInDays_WithExceptionHandling(Client, 45000, 45100))
        End Using
        ' The balance on day 45100 is 100 + 50 sold less 60 + 40 paid, which leaves 50, all of it
        ' Doc2.
        Assert.Equal(50D, Clients_DAO.GetClientBalance_OnDate(Client, 45100))
    End Sub

    <Fact>
    Public Sub POS_permissions_come_from_the_terminals_setup_fields_and_balances_from_its_safe_moves()
        ' Each option is read from the setup-field string. The same string grants one option and
        ' not another, and the two-character string does not grant the restaurant option.
        Assert.True(POS_DAO.CheckSec_SetupFields("0100", POS_DAO.EnumPOS_Security_Options.AllowToReprintDocument))
        Assert.False(POS_DAO.CheckSec_SetupFields("0100", POS_DAO.EnumPOS_Security_Options.PrintClientNameOnReciept))
        Assert.False(POS_DAO.CheckSec_SetupFields("01", POS_DAO.EnumPOS_Security_Options.Restaurants_AllowDeleteOrderItems))
        Dim K As Integer = NewKey()
        Using D As New POS_DAO(ConStr, DBName)
            ' Saves a POS whose setup fields are "0100".
            Dim Pos As Integer = Added(D.SaveData(0, "pos " & K, 1, 1, "pw", 0, 0, 0, 0, 1, "0100", 1))
            InsertRow("Safemoves", "Pos", Pos, "Qtyin", 70D, "Qtyout", 0D)
            InsertRow("Safemoves", "Pos", Pos, "Qtyin", 0D, "Qtyout", 20D)
            ' Column b is the qty in less the qty out over the terminal's safe moves: 70 − 20 =
            ' 50.
            Dim Row As DataRow = D.GetPosBalanceReports_DataTable().Select("serial=" & Pos)(0)
            Assert.Equal(50D, CDec(Row("b")))
        End Using
    End Sub

    <Fact>
    Public Sub Restaurant_tables_go_from_ordering_to_collection_to_free()
        ' The outlet code is the test's own key, so only this test's tables share it.
        Dim K As Integer = NewKey(), Outlet As Integer = K, T1, T2, Item1, Item2 As Integer
        Using T As New Res_Tables_DAO(ConStr, DBName)
            T1 = Added(T.SaveData(0, "t1 " & K, 1, 1, Outlet, 1, 4, "", 0))
            T2 = Added(T.SaveData(0, "t2 " & K, 1, 1, Outlet, 1, 4, "", 0))
        End Using
        ' Reads a table's status from the first row that the outlet query returns for it.
        Dim Status = Function(Table As Integer) CInt(Res_Tables_DAO.GetAllActiveTablesOperationStatus_NoExceptionHandling(Outlet, Table).Rows(0)("opstatus"))
        Assert.Equal(CInt(SystemEnums.EnumRestaurantTableOperationStatus.Available), Status(T1))
        Using M As New Res_TableMoves_DAO(ConStr, DBName)
            ' Two order items on T1 turn it from Available to Working.
            Item1 = Added(M.SaveData(0, T1, 0, 1, 2D, 5D, 0, 0, "", 0, ""))
            Item2 = Added(M.SaveData(0, T1, 0, 2, 1D, 5D, 0, 0, "", 0, ""))
        End Using
        Assert.Equal(CInt(SystemEnums.EnumRestaurantTableOperationStatus.Working), Status(T1))
        Using Cn As New SqlConnection(ConStr)
            Cn.Open()
            ' The transfer and the billing run in one transaction and commit together.
            Dim Tr As SqlTransaction = Cn.BeginTransaction()
            ' One item moves to the other table; the bill of the first covers what is left on it.
            Res_TableMoves_DAO.TransferTableOrderItem_ToAnotherTable_NoExceptionHandling(Item2, T2, Tr)
            ' The last argument is the number of items the bill expects. After the transfer T1
            ' holds one item, so 1 matches and document 77 is set.
            Res_Tables_DAO.UpdateAllTableItemsFromPendingToUnderCollection_NoExceptionHandling(T1, 77, Tr, 1)
            Tr.Commit()
        End Using
        ' The billed T1 waits for cash and reports 77 as its document, while T2 works with the
        ' item moved to it.
        Assert.Equal(CInt(SystemEnums.EnumRestaurantTableOperationStatus.CashPending), Status(T1))
        Assert.Equal(77, Res_Tables_DAO.GetTableUnderCollectionDocSerial_NoException(T1))
        Assert.Equal(CInt(SystemEnums.EnumRestaurantTableOperationStatus.Working), Status(T2))
        Using Cn As New SqlConnection(ConStr)
            Cn.Open()
            Dim Tr As SqlTransaction = Cn.BeginTransaction()
            ' Collecting on 77 frees T1 and leaves 77 on its remaining item.
            Res_Tables_DAO.CollectPaymentAndClearTable(T1, 77, Tr)
            Tr.Commit()
        End Using
        Assert.Equal(CInt(SystemEnums.EnumRestaurantTableOperationStatus.Available), Status(T1))
        Assert.Equal(77, CInt(Scalar("select document from Res_TableMoves where serial=@s", New SqlParameter("@s", Item1))))
        ' A bill that expects more items than the table holds is refused.
        Using Cn As New SqlConnection(ConStr)
            Cn.Open()
            Dim Tr As SqlTransaction = Cn.BeginTransaction()
            ' T2 holds one item but the bill expects 2, so the call throws and the transaction is
            ' rolled back.
            Assert.ThrowsAny(Of Exception)(Sub() Res_Tables_DAO.UpdateAllTableItemsFromPendingToUnderCollection_NoExceptionHandling(T2, 78, Tr, 2))
            Tr.Rollback()
        End Using
        Res_TableMoves_DAO.CloseTableItemOrder_NoExceptionHandling(Item2)
        ' Closing the order item stamps its closetime.
        Assert.False(IsDBNull(Scalar("select closetime from Res_TableMoves where serial=@s", New SqlParameter("@s", Item2))))
    End Sub

    <Fact>
    Public Sub Safes_can_be_deleted_only_without_vouchers_and_the_delete_is_logged()
        Dim K As Integer = NewKey()
        Using D As New Safes_DAO(ConStr, DBName)
            ' The safe's code is K, and the lookup by that code as text finds the safe's serial.
            Dim Safe As Integer = Added(D.SaveData(0, "safe " & K, "", 1, 1, K, 0, 1, 100))
            Assert.Equal(Safe, Safes_DAO.GetSafeAccountID_ViaCode(K.ToString, ConStr))
            ' A starting balance on its own does not count as a related voucher.
            InsertRow("Safemoves", "Safe", Safe, "Movecode", SystemEnums.EnumSafeMovesCodes.Starting_Balance, "Qtyin", 10D)
            Assert.False(D.HasRelatedVouchers_noExHandling(Safe).Enabled)
            ' A client move plus a guard on the safe enable the result, and its text splits into
            ' exactly two lines.
            InsertRow("Safemoves", "Safe", Safe, "Movecode", SystemEnums.EnumSafeMovesCodes.Clients, "Qtyin", 10D)
            InsertRow("Guards", "Safe", Safe)
            Dim Related As SoftexEngine.OptionalParameters.OptionalString = D.HasRelatedVouchers_noExHandling(Safe)
            Assert.True(Related.Enabled)
            Assert.Equal(2, Related.Value.Split(New String() {Environment.NewLine}, StringSplitOptions.None).Length)
            ' Deleting with a reason returns Success, removes the row and logs one row carrying
            ' the remark.
            Assert.Equal(Safes_DAO.EnumDeleteSafe.Success, D.DeleteItem_LogDeleteReason(Safe, 1, "closed " & K, "safe " & K))
            Assert.Equal(0, Count("Safes", "Serial", Safe))
            Assert.Equal(1, CInt(Scalar("select count(*) from MCUsersLogs where sidecode=@s and userremarks=@r", New SqlParameter("@s", Safe), New SqlParameter("@r", "closed " & K))))
        End Using
    End Sub

    <Fact>
    Public Sub Items_c1c2_Setup_adds_the_variants_price_modifiers()
        Dim K As Integer = NewKey(), Item As Integer = K
        Using D As New Items_c1c2_Setup_DAO(ConStr, DBName)
            ' Variant 3 of C1 carries modifiers 1 and 2, and variant 4 of C2 carries 10 and 20.
            Added(D.SaveData(0, Item, SystemEnums.EnumEntityType.ItemMoves_C1, 3, 1D, 2D, 0D, 0D, 0D, 1, 1))
            Added(D.SaveData(0, Item, SystemEnums.EnumEntityType.ItemMoves_C2, 4, 10D, 20D, 0D, 0D, 0D, 1, 1))
            ' The sell modifier for (3, 4) is 2 from C1 plus 20 from C2, or 22. The buy modifier
            ' for (3, 0) is C1's 1, since C2 variant 0 adds nothing.
            Assert.Equal(22D, D.Get_andCalculate_PriceModifier_PerUnit(Item, 3, 4, items_DAO.EnumColumns.Sellprice))
            Assert.Equal(1D, D.Get_andCalculate_PriceModifier_PerUnit(Item, 3, 0, items_DAO.EnumColumns.Buyprice))
            ' A setup record exists for the pair 3 and 4, but none for 3 and 5.
            Assert.True(D.Validate_ItemHas_C1C2_SetupRecord_NoExceptionHandling(Item, 3, 4))
            Assert.False(D.Validate_ItemHas_C1C2_SetupRecord_NoExceptionHandling(Item, 3, 5))
            Using Cn As New SqlConnection(ConStr)
                Cn.Open()
                Dim Tr As SqlTransaction = Cn.BeginTransaction()
                ' Deleting the item's C1 records leaves only C2's 20 in the sell modifier.
                D.DeleteRecordsInTrans_NoExHandling(Item, SystemEnums.EnumEntityType.ItemMoves_C1, Tr)
                Tr.Commit()
            End Using
            Assert.Equal(20D, D.Get_andCalculate_PriceModifier_PerUnit(Item, 3, 4, items_DAO.EnumColumns.Sellprice))
        End Using
    End Sub

    <Fact>
    Public Sub SoftUsersAddOns_keeps_one_value_per_user_key()
        Dim K As Integer = NewKey(), Key As String = SoftUsersAddOns_DAO.SalesRelatedEnums.GetKeyName(SoftUsersAddOns_DAO.SalesRelatedEnums.EnumKeyName.Sales_MaximumItemPriceDiscountPrecentage_SalesInvoice)
        Assert.Equal("SR_2#P", Key)
        Using D As New SoftUsersAddOns_DAO(ConStr, DBName)
            ' Writing the same user key twice keeps a single row holding the later value, 15.
            Assert.True(D.UpdateUserKeyValue_WithExceptionHandling(K, Key, "10", True))
            Assert.True(D.UpdateUserKeyValue_WithExceptionHandling(K, Key, "15", True))
            Assert.Equal("15", D.GetUserKeyValue_NoExceptionHandling(K, Key, False))
            Assert.Equal(1, D.GetUserAddonsKeyValue_DataTable_NoExceptionHandling(K, True).Rows.Count)
            Assert.True(D.DeleteUserSpecificKey_WithExceptionHandling(K, Key, True))
            ' After the delete, the value reads back as empty text.
            Assert.Equal("", D.GetUserKeyValue_NoExceptionHandling(K, Key, True))
        End Using
    End Sub

    <Fact>
    Public Sub ItemMoves_finds_a_batch_number()
        Dim K As Integer = NewKey()
        ' One batch row is inserted for item K in store 2 on document K.
        InsertRow("Itemmoves", "Itemcode", K, "Batchno", "B" & K, "Store", 2, "Document", K)
        Using D As New ItemMoves_DAO(ConStr, DBName)
            ' The batch is found for the item. It is not found when the search is limited to store
            ' 3, nor when document K is excluded.
            Assert.True(D.IfExists_BatchNo_NoExHandling("B" & K, K))
            Assert.False(D.IfExists_BatchNo_NoExHandling("B" & K, K, 3))
            Assert.False(D.IfExists_BatchNo_NoExHandling("B" & K, K, DocumentIDToExclude_:=K))
        End Using
    End Sub

    <Fact>
    Public Sub DocClasses_lists_classes_by_category_and_refuses_to_delete_used_ones()
        Dim K As Integer = NewKey()
        Using D As New DocClasses_DAO(ConStr, DBName)
            Dim Cat As DocClasses_DAO.EnumDocClassesCategories = DocClasses_DAO.EnumDocClassesCategories.Sales_and_SalesReturn_Documents
            ' "b class" is saved before "a class", yet GetDocClasses lists them by name with "a
            ' class" first.
            Dim Used As Integer = Added(D.SaveData(0, "b class " & K, Cat))
            Dim Free As Integer = Added(D.SaveData(0, "a class " & K, Cat))
            Dim Mine = D.GetDocClasses(Cat).Rows.Cast(Of DataRow)().Where(Function(R) CStr(R("name")).EndsWith(" " & K)).Select(Function(R) CStr(R("name"))).ToArray()
            Assert.Equal({"a class " & K, "b class " & K}, Mine)
            ' A Documents row that uses the class blocks its delete, while the unused class may be
            ' deleted.
            InsertRow("Documents", "Docclass", Used)
            Assert.False(D.CanDelete_WithoutExceptionHandling(Used, Cat))
            Assert.True(D.CanDelete_WithoutExceptionHandling(Free, Cat))
        End Using
    End Sub

    <Fact>
    Public Sub GuardChecksView_finds_cheques_by_manual_number_and_gives_a_banks_next_cheque_number()
        Dim K As Integer = NewKey(), Bank As Integer = K
        ' Three payable cheques of bank K get manual numbers 07, 12 and x9, each one through a
        ' guard and a guardchecks link.
        For Each No As String In {"07", "12", "x9"}
            Dim Guard As Integer, Check As Integer
            Using G As New Guards_DAO(ConStr, DBName)
                Guard = Added(G.SaveData(0, 45000, SystemEnums.EnumGuardTypes.Pay_GuardOut, K, "", 1, 1, 7, "supplier", "payment", "", 0, 0, 0, 0, 1D))
            End Using
            Using C As New Checks_DAO(ConStr, DBName)
                Check = Added(C.SaveData(0, 45100, 10D, "", "", 0, 0, SystemEnums.EnumCheckType.Payable, "", No, 0, Bank, "", 0, 0, 1D))
            End Using
            InsertRow("guardchecks", "guard", Guard, "check", Check)
        Next
        Using V As New GuardChecksView_DAO(ConStr, DBName)
            ' When finding the next number, x9 is left out because it is not a number and 07
            ' counts as 7. The highest is 12, so the next is 13.
            Assert.Equal(13, V.GetNextPayableCheckManualNoForBank(Bank))
            ' Manual code 12 finds only the one cheque of 10 for that bank and guard type.
            Dim Found As List(Of GuardChecksView_DAO.GuardChecksViewInfo) = V.GetChecksInformationListByCheckManualCode(12, Bank, SystemEnums.EnumGuardTypes.Pay_GuardOut)
            Assert.Single(Found)
            Assert.Equal(10D, Found(0).Amount)
        End Using
        ' A bank whose numbers are 9 and 10 goes on with 11.
        For Each No As String In {"9", "10"}
            Dim Guard As Integer, Check As Integer
            Using G As New Guards_DAO(ConStr, DBName)
                Guard = Added(G.SaveData(0, 45000, SystemEnums.EnumGuardTypes.Pay_GuardOut, K, "", 1, 1, 7, "supplier", "payment", "", 0, 0, 0, 0, 1D))
            End Using
            Using C As New Checks_DAO(ConStr, DBName)
                Check = Added(C.SaveData(0, 45100, 10D, "", "", 0, 0, SystemEnums.EnumCheckType.Payable, "", No, 0, Bank + 1, "", 0, 0, 1D))
            End Using
            InsertRow("guardchecks", "guard", Guard, "check", Check)
        Next
        Using V As New GuardChecksView_DAO(ConStr, DBName)
            Assert.Equal(11, V.GetNextPayableCheckManualNoForBank(Bank + 1))
        End Using
    End Sub

    <Fact>
    Public Sub IMExpMoves_reads_and_deletes_one_vouchers_moves()
        Dim K As Integer = NewKey()
        Using D As New IMExpMoves_DAO(ConStr, DBName)
            ' Two moves are saved for voucher K and one for K+1.
            Added(D.SaveData(0, 45000, 1, "customs", 5D, 0, 1D, 1, 0, 0, 0, 0, 0, 0, 0, K))
            Added(D.SaveData(0, 45000, 1, "freight", 7D, 0, 1D, 1, 0, 0, 0, 0, 0, 0, 0, K))
            Dim Other As Integer = Added(D.SaveData(0, 45000, 1, "other", 1D, 0, 1D, 1, 0, 0, 0, 0, 0, 0, 0, K + 1))
            Assert.Equal(2, D.GetImExpMovesForSepcificVoucher_NoExHandling(K, False).Rows.Count)
            Using Cn As New SqlConnection(ConStr)
                Cn.Open()
                Dim Tr As SqlTransaction = Cn.BeginTransaction()
                ' Deletes every move of voucher K inside the transaction. Voucher K+1's row can
                ' still be loaded afterwards.
                D.DeleteIMExpMovesForSpecificVoucher_InTrans_NoExHandling(K, Tr)
                Tr.Commit()
            End Using
            Assert.Equal(0, D.GetImExpMovesForSepcificVoucher_NoExHandling(K, True).Rows.Count)
            Assert.Equal(Other, D.LoadItem(Other).Serial)
        End Using
    End Sub

    <Fact>
    Public Sub ItemPrices_switches_off_every_offer_on_an_item()
        Dim K As Integer = NewKey()
        Using D As New ItemPrices_DAO(ConStr, DBName)
            ' Adds an active offer and a time-limited offer on item K.
            Dim A As Integer = Added(D.SaveData(0, 45000, 45100, K, SystemEnums.EnumItemPriceStatus.Active, 9D, 1D, 5D, "", 0D, 0, 0, 0))
            Dim B As Integer = Added(D.SaveData(0, 45000, 45100, K, SystemEnums.EnumItemPriceStatus.LimitedTime, 8D, 6D, 9D, "", 0D, 0, 0, 0))
            Using Cn As New SqlConnection(ConStr)
                Cn.Open()
                Dim Tr As SqlTransaction = Cn.BeginTransaction()
                ' Both offers end up NotActive, whatever status each one started with.
                D.Disable_AllSpecialOffers_OnSpecificItem_InTrans_NoExHandling(K, Tr)
                Tr.Commit()
            End Using
            Assert.Equal(CInt(SystemEnums.EnumItemPriceStatus.NotActive), D.LoadItem(A).Status)
            Assert.Equal(CInt(SystemEnums.EnumItemPriceStatus.NotActive), D.LoadItem(B).Status)
        End Using
    End Sub

    <Fact>
    Public Sub LoanMoves_allows_deleting_a_loan_account_with_only_its_starting_balance()
        Dim K As Integer = NewKey()
        Using D As New LoanMoves_DAO(ConStr, DBName)
            ' A starting-balance move alone still lets the loan account be deleted. Any later
            ' move, code 1 here, blocks the delete.
            Added(D.SaveData(0, 45000, "start", 0, 100D, 0D, K, SystemEnums.EnumLoans_and_Cares_MoveCodes.Starting_Balance, 0))
            Assert.True(D.CanDeleteLoanAccount_WithExceptionHandling(K))
            Added(D.SaveData(0, 45001, "paid", 0, 0D, 10D, K, 1, 0))
            Assert.False(D.CanDeleteLoanAccount_WithExceptionHandling(K))
        End Using
    End Sub

    <Fact>
    Public Sub ImItems_gives_an_items_price_for_a_side()
        Dim K As Integer = NewKey()
        Using D As New ImItems_DAO(ConStr, DBName)
            ' Sets a price of 12.5 for item K with side type Banks and side 3.
            Added(D.SaveData(0, K, 12.5D, 1D, 0D, "", SystemEnums.EnumEntityType.Banks, 3, 1D, 0))
        End Using
        Assert.Equal(12.5D, ImItems_DAO.GetItemPrice(K, SystemEnums.EnumEntityType.Banks, 3))
        ' A side with no price record gets 0.
        Assert.Equal(0D, ImItems_DAO.GetItemPrice(K, SystemEnums.EnumEntityType.Banks, 4))
    End Sub

    <Fact>
    Public Sub RentalContracts_gives_the_next_numeric_code_and_the_linked_sales_document()
        Dim K As Integer = NewKey()
        Using D As New RentalContracts_DAO(ConStr, DBName)
            ' Reads the next numeric code before this test's contracts are saved.
            Dim NextCode As Integer = D.GetNextManualCode
            Assert.True(NextCode > 0)
            Dim Doc As Integer = InsertRow("Documents", "Code", K)
            Dim Contract As Integer = Added(D.SaveData(0, CStr(NextCode), 45000, 0, 45010, 0, 0, 0, 0, 0, 0, 1, "", "", "", 0, 0, 0, 0, 0, Doc, 0, 0D, 0))
            ' The second contract's code is not a number, so the next code ignores it and steps
            ' only to NextCode + 1.
            Added(D.SaveData(0, "R" & K, 45000, 0, 45010, 0, 0, 0, 0, 0, 0, 1, "", "", "", 0, 0, 0, 0, 0, K, 0, 0D, 0))
            Assert.Equal(NextCode + 1, D.GetNextManualCode)
            ' Gets the sales document linked to the first contract.
            Assert.Equal(Doc, D.GetLinkedSalesDocSerial(Contract))
        End Using
    End Sub

    <Fact>
    Public Sub StoresCustomItemLimits_lists_and_clears_an_items_limits_over_the_branchs_stores()
        Dim K As Integer = NewKey()
        ' Two stores of the test's own are created, one in branch K and one in branch K+1.
        Dim Here As Integer = InsertRow("stores", "Name", "here " & K, "Branch", K)
        Dim There As Integer = InsertRow("stores", "Name", "there " & K, "Branch", K + 1)
        Using D As New StoresCustomItemLimits_DAO(ConStr, DBName)
            Added(D.SaveData(0, K, Here, 1D, 9D, 3D, 1))
            Added(D.SaveData(0, K, There, 2D, 8D, 4D, 1))
            Assert.Equal(2, D.GetItemLimitsOverAllStores(K).Rows.Count)
            Using Cn As New SqlConnection(ConStr)
                Cn.Open()
                Dim Tr As SqlTransaction = Cn.BeginTransaction()
                ' Item and branch are both K here, so only the limit in branch K's store is
                ' removed and There's limit remains.
                D.DeleteItemStoresLimitSetup_InTrans_NoExeptionHandling(K, K, Tr)
                Tr.Commit()
            End Using
            Dim Left As DataTable = D.GetItemLimitsOverAllStores(K)
            Assert.Equal(There, CInt(Left.Rows.Cast(Of DataRow)().Single()("Store")))
        End Using
    End Sub

    <Fact>
    Public Sub ClientsItemsLocks_reports_reservations_by_client_status_and_expiry()
        ' Today comes from this machine's clock. The locks expire 5 days after it and 5 days
        ' before it.
        Dim K As Integer = NewKey(), Today As Integer = SoftexEngine.Softex_Library_Variables_and_Routines.getdatex(Now)
        Using D As New ClientsItemsLocks_DAO(ConStr, DBName)
            Added(D.SaveData(0, K, 1, 1, 2D, 1D, 0, 1, ClientsItemsLocks_DAO.EnumLockStatus.Locked, "", Today + 5))
            Added(D.SaveData(0, K, 2, 1, 2D, 1D, 0, 1, ClientsItemsLocks_DAO.EnumLockStatus.Locked, "", Today - 5))
            Added(D.SaveData(0, K, 3, 1, 2D, 1D, 0, 1, ClientsItemsLocks_DAO.EnumLockStatus.Unlocked, "", Today + 5))
            ' Lists the item codes the report returns for a status and the valid and expired
            ' switches, sorted and joined.
            Dim Items = Function(Status As ClientsItemsLocks_DAO.EnumLockStatus, Valid As Boolean, Expired As Boolean) String.Join(",",
                            D.GetLockedItems_DataTable(K, Status, Valid, Expired, New SoftexDAO.RangeInfo(True, Today, Today), 0, 0).Rows.Cast(Of DataRow)().Select(Function(R) CStr(R("itemcode"))).OrderBy(Function(X) X))
            ' Locked with both switches on gives item 1 (still valid) and item 2 (expired). The
            ' unlocked item 3 is left out.
            Assert.Equal("1,2", Items(ClientsItemsLocks_DAO.EnumLockStatus.Locked, True, True))
            Assert.Equal("1", Items(ClientsItemsLocks_DAO.EnumLockStatus.Locked, True, False))
            Assert.Equal("2", Items(ClientsItemsLocks_DAO.EnumLockStatus.Locked, False, True))
            ' Filter_ShowAll ignores the status and lists all three.
            Assert.Equal("1,2,3", Items(ClientsItemsLocks_DAO.EnumLockStatus.Filter_ShowAll, True, True))
        End Using
    End Sub

    <Fact>
    Public Sub Items_are_found_by_code_and_added_through_UpdateDataTable()
        Dim K As Integer = NewKey()
        Using D As New items_DAO(ConStr, DBName)
            Dim Cols As New List(Of items_DAO.EnumColumns) From {items_DAO.EnumColumns.Serial, items_DAO.EnumColumns.Name, items_DAO.EnumColumns.Code, items_DAO.EnumColumns.Sellprice}
            ' Serial = -1 matches no row, which gives an empty table with the chosen columns to
            ' add to.
            Dim Tbl As DataTable = D.GetDataTable(Cols, New List(Of items_DAO.Criteria) From {New items_DAO.Criteria(items_DAO.EnumColumns.Serial, SoftexDAO.EnumDataType.Int, -1, SoftexDAO.EnumOperation.Equal)}).Tables(0)
            Dim Row As DataRow = Tbl.NewRow()
            Row("Serial") = 0 : Row("Name") = "item " & K : Row("Code") = "C" & K : Row("Sellprice") = 4.5D
            Tbl.Rows.Add(Row)
            ' Inserts the new row from every column except Serial, and the new serial is written
            ' back into the row.
            Assert.True(D.UpdateDataTable(Tbl, Cols.Skip(1).ToList(), items_DAO.EnumColumns.Serial))
            Dim Item As Integer = CInt(Row("Serial"))
            Assert.Equal(Item, D.GetItemSerial_ByCode("C" & K))
            ' A code that no item has gives 0.
            Assert.Equal(0, D.GetItemSerial_ByCode("none " & K))
            Assert.Equal(4.5D, D.LoadItem(Item).Sellprice)
            ' Runs the shared steps: the item is listed, paged as page 1 of 1, and then deleted.
            ListsAndPages(D, Item)
            Deletes(D, Item)
        End Using
    End Sub

    <Fact>
    Public Sub Pics_gives_the_pictures_of_a_documents_items_and_shrinks_pictures()
        Dim K As Integer = NewKey()
        ' The document holds item K in Itemmoves and item K+1 in docs. K+2 is in neither.
        Dim Doc As Integer = InsertRow("Documents", "Code", K)
        InsertRow("Itemmoves", "Document", Doc, "Itemcode", K)
        InsertRow("docs", "Document", Doc, "Itemcode", K + 1)
        Using D As New Pics_DAO(ConStr, DBName)
            Using Big As New Drawing.Bitmap(600, 450)
                Dim Small As Drawing.Image = D.GetThumbnail(Big)
                ' A 600 × 450 picture shrinks to a width of 150. Its height, 450 × 150 / 600 =
                ' 112.5, comes back as 112.
                Assert.Equal(New Drawing.Size(150, 112), Small.Size)
                Dim Bytes() As Byte = D.GetByteArray_FromImage(Small)
                For Each Item As Integer In {K, K + 1, K + 2}
                    ' Each of the three items gets the small picture.
                    Added(D.SaveData(0, Bytes, Pics_DAO.EnumPicCategory.ItemsPics, Item, 1, Bytes))
                Next
            End Using
            ' Only K and K+1 come back, since those are the items the document holds.
            Dim Found As DataTable = D.GetItemsPicsForSpecificDocumnet(Doc, True, False)
            Assert.Equal({K, K + 1}, Found.Rows.Cast(Of DataRow)().Select(Function(R) CInt(R("itemcode"))).OrderBy(Function(X) X).ToArray())
            Assert.True(Found.Columns.Contains("smallpic"))
        End Using
    End Sub

    <Fact>
    Public Sub IMLCs_finds_an_LCs_final_purchase_invoice_finalization_voucher_and_container_items()
        Dim K As Integer = NewKey(), Lc As Integer
        Using D As New IMLCs_DAO(ConStr, DBName)
            Lc = Added(D.SaveData(0, "lc " & K, "", "", "", 0, 0, 0, "", "", "", "", "", 2D, "", 0, "", 0, 0, 0, 1, 1))
        End Using
        Dim Invoice, Final As Integer
        Using D As New Documents_DAO(ConStr, DBName)
            ' The purchase invoice and the finalization voucher are both linked to the LC.
            Invoice = Added(D.SaveData(0, 45000, K, SystemEnums.EnumDocTypes.Importing_SupplierPurchaseInvoice, 0, 0, 30D, 0D, 0D, 0D, "", 1, "", Lc, 0, 1, 0, Now, 0, 0D, 0D, 45000, 0, 0D, 0, 0, 1, 2D, 0, 0, "", "", 0D, 0, 0, 0D))
            Final = Added(D.SaveData(0, 45010, K, SystemEnums.EnumDocTypes.LC_Finalization_Voucher, 0, 0, 0D, 0D, 0D, 0D, "", 1, "", Lc, 0, 1, 0, Now, 0, 0D, 0D, 45010, 0, 0D, 0, 0, 0, 1D, 0, 0, "", "", 0D, 0, 0, 0D))
        End Using
        ' Adds one invoice line: 3 at a price of 10.
        InsertRow("docs", "Document", Invoice, "Itemcode", K, "Qty", 3D, "Price", 10D)
        Using C As New ImConItems_DAO(ConStr, DBName)
            Added(C.SaveData(0, K, 3D, 1D, 0, 2D, 1D, "", 1, Lc, 0))
        End Using
        Assert.Equal(Invoice, IMLCs_DAO.GetFinalPurchaseInvoice_DocSerial(Lc))
        Assert.Equal(Final, IMLCs_DAO.GetLCFinalizationVoucher_DocSerial(Lc))
        Assert.Equal(10D, CDec(IMLCs_DAO.GetFinalPurchaseInvoice_ItemsDataTable(Lc).Rows(0)("price")))
        ' Asked with False, the same line's price comes back as 5 instead of 10.
        Assert.Equal(5D, CDec(IMLCs_DAO.GetFinalPurchaseInvoice_ItemsDataTable(Lc, False).Rows(0)("price")))
        Assert.Equal(3D, CDec(IMLCs_DAO.GetLcContainerItems_ItemsDataTable(Lc).Rows(0)("qty")))
        ' An LC with no invoice gives 0.
        Assert.Equal(0, IMLCs_DAO.GetFinalPurchaseInvoice_DocSerial(Lc + 1000000))
    End Sub

    <Fact>
    Public Sub SafeMoves_reads_cash_vouchers_edits_a_column_and_sums_one_up()
        Dim K As Integer = NewKey(), Safe As Integer
        Using S As New Safes_DAO(ConStr, DBName)
            Safe = Added(S.SaveData(0, "safe " & K, "", 1, 0, K, 0, 1, 100))
        End Using
        ' A cash move of 250 in is inserted directly with the fields that the details text shows.
        Dim Move As Integer = InsertRow("Safemoves", "Safe", Safe, "Code", K, "Qtyin", 250D, "Qtyout", 0D, "Movedate", 45000, "Sidename", "client " & K, "Movetext", "paid", "Coin", 0, "Coinrate", 1D, "Scode", 1)
        Using D As New SafeMoves_DAO(ConStr, DBName)
            Assert.Equal(250D, D.LoadItem(Move).Qtyin)
            Dim Cols As New List(Of SafeMoves_DAO.EnumColumns) From {SafeMoves_DAO.EnumColumns.Serial, SafeMoves_DAO.EnumColumns.Qtyin, SafeMoves_DAO.EnumColumns.Sidename}
            Dim Filters As New List(Of SafeMoves_DAO.Criteria) From {New SafeMoves_DAO.Criteria(SafeMoves_DAO.EnumColumns.Safe, SoftexDAO.EnumDataType.Int, Safe, SoftexDAO.EnumOperation.Equal)}
            Assert.Equal(Move, CInt(D.GetDataTable(Cols, Filters).Tables("d0").Rows(0)("Serial")))
            ' Paged as rows 1 to 1, the second table, d1, reports 1 row in all.
            Assert.Equal(1, CInt(D.GetDataTable(Cols, Filters, New SoftexDAO.RangeInfo(True, 1, 1)).Tables("d1").Rows(0)("RowsCount")))
            ' Setting Movetext by serial writes the column to the row, as LoadItem then shows.
            D.Movetext(Move) = "paid in full"
            Assert.Equal("paid in full", D.LoadItem(Move).Movetext)
            Dim Text As String = D.ToString_Details(Move)
            ' (Names from the lookup caches are as fresh as those caches; the row's own fields are checked.)
            Assert.Contains("client " & K, Text)
            Assert.Contains("paid in full", Text)
            ' Amounts appear with two decimals in the details text.
            Assert.Contains("250.00", Text)
        End Using
    End Sub

    <Fact>
    Public Sub Bank_vouchers_and_client_subscriptions_sum_themselves_up()
        Dim K As Integer = NewKey()
        Using B As New Banks_DAO(ConStr, DBName)
            Dim Bank As Integer = Added(B.SaveData(0, "bank " & K, "", "", "", "", "", "", 1, 0, 1))
            Using D As New Bankmoves_DAO(ConStr, DBName)
                ' A deposit of 300 goes to the new bank, with a side name for the details text.
                Dim V As Integer = Added(D.SaveData(0, 45050, "deposit", Bank, 300D, 0D, 0, 0, 1, SystemEnums.EnumBankMovesCodes.Cash_WithDrawals_and_Deposits, 0, 5, "client " & K, "", 0, 0, 0, 1D, 0))
                Dim Text As String = D.ToString_Details(V)
                Assert.Contains("client " & K, Text)
                Assert.Contains("deposit", Text)
                Assert.Contains("300.00", Text)
            End Using
        End Using
        Dim Client As Integer = InsertRow("Clients", "Name", "client " & K, "Status", 1)
        Using S As New ClientsSubscriptions_DAO(ConStr, DBName)
            ' Adds a yearly subscription of 120 for the client.
            Dim Sub_ As Integer = Added(S.SaveData(0, 45000, 45365, 0, "yearly service", 120D, 0, 1D, Client, "", 1, SystemEnums.EnumStatus.Active))
            Dim Text As String = ClientsSubscriptions_DAO.ToStringDetails(S.LoadItem(Sub_))
            Assert.Contains("yearly service", Text)
            Assert.Contains("120.00", Text)
        End Using
    End Sub

End Class
