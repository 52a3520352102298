' Builds a transaction summary for one date range by aggregating up to four kinds of movement into
' a single DataTable: cash-safe moves, bank moves, receivable guards and payable guards, each only
' when its Show flag is set. Every section runs a grouped SQL query and fills the shared table d.
' It then labels the rows it just added with a main group, a subgroup and an account name, taken
' from lookup tables that are all loaded once at the start. Because later fills append rows and
' new columns to the same table, each section picks out its own rows by a column only its query
' returns. After the last section the table is committed, passed to
' Format_TransSummaryReport_ToRemoveDuplications, and that function's result is returned.
Imports System.Data.SqlClient
Imports MC_Shared.DataStructures
Imports SoftexEngine

Partial Public Class ReportsDB

    ''' <summary>
    ''' A value of 0 for Branch_, SafeCode_ or BankCode_ drops that filter, and the filters can be
    ''' combined. SafeCode_ applies to the cash, receivable and payable sections, while BankCode_
    ''' applies only to bank moves. DateInterval_ bounds are converted to Int32 and compared
    ''' inclusively against movedate, so From 20 and To 30 keeps rows dated 20 through 30.
    ''' </summary>
    Shared Function GetTransSummaryReport(ByVal DateInterval_ As ObjRangeFilter, ByVal ShowCash_ As Boolean, ByVal ShowRecievables_ As Boolean, _
                                    ByVal ShowPayables_ As Boolean, ByVal ShowBankMoves_ As Boolean, ByVal Branch_ As Integer, ByVal SafeCode_ As Integer, _
                                    ByVal BankCode_ As Integer) As DataTable
        ' The connection is never opened explicitly: each SqlDataAdapter.Fill opens a closed
        ' connection and closes it again. The Using block disposes the connection on every exit
        ' path, including the Catch.
        Using con As New SqlConnection(GetConStr)
            Try
                '-----------------------------------------
                Dim d As New DataTable("d")
                ' Every lookup table is loaded whatever the Show flags are, and the same tables
                ' are reused by all four sections, for example et for cash expenses, bank expenses
                ' and guard expenses.
                Dim cn As DataTable = GetsuppliersTbl()

                Dim cl As DataTable = GetClientsTbl(DifferentialCache.EnumEncryptionMethod.Encrypted)
                Dim et As DataTable = GetetypesTbl()
                Dim it As DataTable = GetitypesTbl()
                Dim vet As DataTable = GetVehiclesETypesTBL()
                Dim Creditors As DataTable = GetTreeEntitiesTbl(SystemEnums.EnumTreeEntitiesFlag.Creditors, False)
                Dim Debtors As DataTable = GetTreeEntitiesTbl(SystemEnums.EnumTreeEntitiesFlag.Debtors, False)
                Dim br As DataTable = GetBanksTbl()
                Dim sf As DataTable = GetSafesTbl()
                Dim dr As DataTable = GetdrawersTbl()
                Dim ln As DataTable = GetloansTbl()
                Dim ps As DataTable = GetstationsTbl()
                '---------------------------------------
                If ShowCash_ = True Then
                    ' Rows are grouped by movecode, sidecode and safe, so two cash moves with
                    ' movecode 1, sidecode 7 and safe 2 carrying qtyin 100 and 50 become one row
                    ' with qtyin 150. The branch filter keeps only safes whose branch matches.
                    Using da As New SqlClient.SqlDataAdapter("select movecode,sidecode,sum(qtyin) as qtyin,sum(qtyout) as qtyout,safe from safemoves where movedate between " & Convert.ToInt32(DateInterval_.FromValue) & " and " & Convert.ToInt32(DateInterval_.ToValue) & IIf(SafeCode_ = 0, "", " and safe=" & SafeCode_) & _
                                             IIf(Branch_ = 0, "", " and safemoves.safe in (select serial from safes where branch=" & Branch_ & ")") & " group by movecode,sidecode,safe", con)
                        ' Fill creates the table's columns from this result, and that includes the
                        ' safe column the loop below uses to pick out cash rows.
                        da.Fill(d)
                    End Using
                    ' None of the queries select maingroup, subgroup or name, so the labelling
                    ' loop depends on the table having those columns once this call returns. The
                    ' call is repeated after every fill, so it also covers the columns that fill
                    ' just added.
                    Shape_GetTransSummaryReport_ReportColumns(d)
                    ' While it is the first enabled section, this loop sees only cash rows. The
                    ' same pattern in later sections walks every row in d, including rows added by
                    ' earlier sections.
                    For Each r As DataRow In d.Rows
                        ' Only rows from the safemoves query have a non-null safe value. Rows
                        ' appended later by the other queries get DBNull in this column.
                        If IsDBNull(r.Item("safe")) = False Then

                            r("maingroup") = "ح. نقدية"
                            ' The movecode picks the subgroup label and the lookup table used for
                            ' the name. Codes with no account behind them, such as 0, 77, 52 and
                            ' 53, get a fixed name and ignore sidecode.
                            Select Case CInt(r.Item("movecode"))

                                Case 0
                                    r("subgroup") = "تسويات زيادة و عجز صندوق"
                                    r("name") = "حركات متنوعة"
                                Case 77
                                    r("subgroup") = "قيود تسوية"
                                    r("name") = "حركات متنوعة"
                                Case 50
                                    r("subgroup") = "إيداعات بنكية"
                                    ' The sidecode is resolved against whichever lookup table fits
                                    ' the move type. For bank deposits and withdrawals that is the
                                    ' banks table; for transfers between safes it is the safes
                                    ' table.
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), br, "name")
                                Case 10
                                    r("subgroup") = "مسحوبات بنكية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), br, "name")
                                Case 54
                                    r("subgroup") = "تحويلات نقدية بين حسابات الصندوق"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), sf, "name")
                                Case 1
                                    r("subgroup") = "ح. عملاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cl, "name")
                                Case 52
                                    r("subgroup") = "تحصيل نقدى أ. قبض"
                                    r("name") = "ح. أوراق فبض"
                                Case 67
                                    r("subgroup") = "ح. دائنة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Creditors, "name")
                                Case 68
                                    r("subgroup") = "ح. مدينة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Debtors, "name")
                                Case 21
                                    r("subgroup") = "ح. جارى شركاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), dr, "name")
                                Case 3
                                    r("subgroup") = "ح. مصروفات عامة و متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case 32
                                    r("subgroup") = "ح. إيرادات متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), it, "name")

                                ' Codes 30 and 31 share one subgroup and one lookup table, so both
                                ' end up under the same label.
                                Case 30, 31
                                    r("subgroup") = "ح. عهد نقدية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), ln, "name")
                                Case 51
                                    r("subgroup") = "ح. مراكز تشغيل خارجية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), ps, "name")
                                Case 53
                                    r("subgroup") = "سداد نقدى أ. دفع"
                                    r("name") = "ح. أوراق دفع"
                                Case 28
                                    r("subgroup") = "مصروفات إنتاج و تصنيع مباشرة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case 13
                                    r("subgroup") = "سداد مصروفات مستحقة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case 65
                                    r("subgroup") = "ح. ضرائب مبيعات"
                                    r("name") = "سداد ضريبة مبيعات"
                                Case 66
                                    r("subgroup") = "ح. ضرائب ارباح تجارية و صناعية"
                                    r("name") = "سداد ضرائب ارباح تجارية و صناعية"

                                Case -1 ' opening balance
                                    r("subgroup") = "رصيد أول المدة"
                                    r("name") = "رصيد أول المدة"
                                Case 2
                                    r("subgroup") = "ح. موردين"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cn, "name")
                                Case 15
                                    r("subgroup") = "مصروفات سيارات"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), vet, "name")
                                ' Any movecode not listed falls into a catch-all subgroup with a
                                ' generic name, so every cash row gets a label.
                                Case Else
                                    r("subgroup") = "حسابات أخرى"
                                    r("name") = "حسابات متنوعة"
                            End Select
                            ' If the lookup returns blank or whitespace-only text, for example
                            ' when a sidecode has no matching entry, a fallback name is written so
                            ' the row never reaches the report unnamed.
                            If r("name").ToString.Trim.Length = 0 Then r("name") = "ح. متنوعة"
                        End If
                    Next
                End If
                '------------------------
                If ShowBankMoves_ = True Then
                    ' Same grouping as the cash query, but keyed by bank. BankCode_ narrows the
                    ' query to one bank, and Branch_ keeps only banks of that branch.
                    Using da As New SqlClient.SqlDataAdapter("select movecode,sidecode,sum(qtyin) as qtyin,sum(qtyout) as qtyout,bank from bankmoves where movedate between " & Convert.ToInt32(DateInterval_.FromValue) & " and " & Convert.ToInt32(DateInterval_.ToValue) & IIf(BankCode_ = 0, "", " and bank=" & BankCode_) & _
                                             IIf(Branch_ = 0, "", " and bankmoves.bank in (select serial from banks where branch=" & Branch_ & ")") & " group by movecode,sidecode,bank", con)
                        ' Filling into d appends the bank rows and adds the bank column. Any cash
                        ' rows already in d get DBNull in bank, while the new rows get DBNull in
                        ' safe.
                        da.Fill(d)
                    End Using
                    ' Called again so the appended bank rows and any new columns go through the
                    ' same shaping before labelling.
                    Shape_GetTransSummaryReport_ReportColumns(d)
                    For Each r As DataRow In d.Rows
                        ' The bank column separates bank rows from the cash rows filled earlier,
                        ' so the cash labels are not overwritten.
                        If IsDBNull(r.Item("bank")) = False Then
                            r("maingroup") = "ح. بنوك"
                            ' The raw movecode is cast to the bank move enum. A value with no
                            ' named member still converts and ends in the Case Else branch.
                            Dim v As SystemEnums.EnumBankMovesCodes = CType(r.Item("movecode"), SystemEnums.EnumBankMovesCodes)
                            Select Case v
                                Case SystemEnums.EnumBankMovesCodes.Adjustment_Record
                                    r("subgroup") = "تسويات ح. بنوك"
                                    r("name") = "حركات متنوعة"
                                Case SystemEnums.EnumBankMovesCodes.BankExpenses
                                    r("subgroup") = "مصروفات بنكية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case SystemEnums.EnumBankMovesCodes.Income_BankProfit
                                    r("subgroup") = "أرباح بنكية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), it, "name")
                                Case SystemEnums.EnumBankMovesCodes.BankTransfers
                                    r("subgroup") = "تحويلات بنكية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), br, "name")
                                ' Cash withdrawals and deposits name the other side of the move
                                ' from the safes table, which mirrors the cash section's bank
                                ' cases.
                                Case SystemEnums.EnumBankMovesCodes.Cash_WithDrawals_and_Deposits
                                    r("subgroup") = "مسحوبات نقدية"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), sf, "name")
                                Case SystemEnums.EnumBankMovesCodes.Client_Payment
                                    r("subgroup") = "ح. عملاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cl, "name")
                                Case SystemEnums.EnumBankMovesCodes.CollectingChecksintoAccount
                                    r("subgroup") = "تحصيل أ. قبض بالحساب"
                                    r("name") = "أ. قبض متنوعة"
                                Case SystemEnums.EnumBankMovesCodes.Creditors_Accounts
                                    r("subgroup") = "ح. دائنة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Creditors, "name")
                                Case SystemEnums.EnumBankMovesCodes.Debitors_Accounts
                                    r("subgroup") = "ح. مدينة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Debtors, "name")
                                Case SystemEnums.EnumBankMovesCodes.DeducingChecksFromAccount
                                    r("subgroup") = "خصم أ. دفع من الحساب"
                                    r("name") = "أ. دفع متنوعة"
                                Case SystemEnums.EnumBankMovesCodes.Drawers_Accounts
                                    r("subgroup") = "ح. جارى شركاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), dr, "name")
                                Case SystemEnums.EnumBankMovesCodes.Starting_Balance ' opening balance
                                    r("subgroup") = "رصيد أول المدة"
                                    r("name") = "رصيد أول المدة"
                                Case SystemEnums.EnumBankMovesCodes.SupplierPayment
                                    r("subgroup") = "ح. موردين"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cn, "name")

                                Case Else
                                    r("subgroup") = "حسابات أخرى"
                                    r("name") = "حسابات متنوعة"
                            End Select

                            ' Same fallback as in the cash section: a blank name becomes a generic
                            ' label.
                            If r("name").ToString.Trim.Length = 0 Then r("name") = "ح. متنوعة"
                        End If
                    Next
                End If
                '------------------------------
                If ShowRecievables_ = True Then
                    ' Pulls receivable guards, gtype 0 and 1, summed per movecode, sidecode and
                    ' gtype. The constant column gr exists only to mark these rows. The safe and
                    ' branch filters work through the view's safe column, as they do for cash.
                    Using da As New SqlClient.SqlDataAdapter("select gtype,movecode,sidecode,sum(amount) as amount, '0' as gr from guardsview where gtype in (0,1)" & " and movedate between " & Convert.ToInt32(DateInterval_.FromValue) & " and " & Convert.ToInt32(DateInterval_.ToValue) & IIf(SafeCode_ = 0, "", " and safe=" & SafeCode_) & _
                                             IIf(Branch_ = 0, "", " and GuardsView.safe in (select serial from safes where branch=" & Branch_ & ")") & " group by movecode,sidecode,gtype", con)
                        ' The rows are appended to d and arrive with an amount column instead of
                        ' qtyin and qtyout. Rows from earlier sections get DBNull in the new gr
                        ' and amount columns.
                        da.Fill(d)
                    End Using
                    ' Shaping runs again so the rows just added carry the columns the loop writes
                    ' to.
                    Shape_GetTransSummaryReport_ReportColumns(d)
                    For Each r As DataRow In d.Rows
                        ' gr is the constant '0' from the query, so it is non-null only on
                        ' receivable rows and DBNull on cash, bank and later payable rows.
                        If IsDBNull(r.Item("gr")) = False Then
                            r("maingroup") = "ح. أ. قبض"


                            ' The summed amount is moved into qtyin or qtyout so guard rows line
                            ' up with cash and bank rows in the same two columns. The query admits
                            ' only gtype 0 and 1, so one of these two cases always applies.
                            Select Case CInt(r.Item("gtype"))
                                Case 0 'recievables
                                    r("qtyin") = r.Item("amount")
                                    r("qtyout") = 0
                                Case 1 'paid
                                    r("qtyout") = r.Item("amount")
                                    r("qtyin") = 0
                            End Select

                            ' Receivable rows are cast to the guard move enum and labelled the
                            ' same way as in the payables section below.
                            Dim f As SystemEnums.EnumRecGuardsMovesCodes = CType(r.Item("movecode"), SystemEnums.EnumRecGuardsMovesCodes)
                            Select Case f
                                ' Client-related guard moves take their names from the clients
                                ' table.
                                Case SystemEnums.EnumRecGuardsMovesCodes.checks_Back_to_Clients, SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks
                                    r("subgroup") = "ح. عملاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cl, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks
                                    r("subgroup") = "تحت التحصيل بالبنك"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), br, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Creditors_Accounts
                                    r("subgroup") = "ح. دائنة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Creditors, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Debitors_Accounts
                                    r("subgroup") = "ح. مدينة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Debtors, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Dead_Debts
                                    r("subgroup") = "ح. ديون معدومة"
                                    r("name") = "تحويل أ. قبض لحساب ديون معدومة"
                                Case SystemEnums.EnumRecGuardsMovesCodes.Drawers_and_Partners
                                    r("subgroup") = "ح. جارى شركاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), dr, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.General_Expenses
                                    r("subgroup") = "ح. مصروفات عامة و متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.General_Income
                                    r("subgroup") = "ح. إيرادات متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), it, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Return_From_Bank
                                    r("subgroup") = "أ. قبض مرتدة من البنك"
                                    r("name") = "إستلام أوراق فبض مرتدة من البنك"
                                Case SystemEnums.EnumRecGuardsMovesCodes.StartingBalance
                                    r("subgroup") = "رصيد أول المدة"
                                    r("name") = "رصيد أول المدة"
                                Case SystemEnums.EnumRecGuardsMovesCodes.Suppliers

                                    r("subgroup") = "ح. موردين"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cn, "name")

                                Case Else
                                    r("subgroup") = "حسابات أخرى"
                                    r("name") = "حسابات متنوعة"
                            End Select
                            ' Blank names get the same generic fallback label used in every
                            ' section.
                            If r("name").ToString.Trim.Length = 0 Then r("name") = "ح. متنوعة"
                        End If
                    Next
                End If
                '-----------------------------
                If ShowPayables_ = True Then
                    ' Payables use only gtype 2, with the same safe and branch filters and a
                    ' constant gp column that marks these rows.
                    Using da As New SqlClient.SqlDataAdapter("select gtype,movecode,sidecode,sum(amount) as amount, '0' as gp from guardsview where gtype=2" & " and movedate between " & Convert.ToInt32(DateInterval_.FromValue) & " and " & Convert.ToInt32(DateInterval_.ToValue) & IIf(SafeCode_ = 0, "", " and safe=" & SafeCode_) & _
                                             IIf(Branch_ = 0, "", " and GuardsView.safe in (select serial from safes where branch=" & Branch_ & ")") & " group by movecode,sidecode,gtype", con)
                        da.Fill(d)
                    End Using
                    ' The final reshape, covering the payable rows and the gp column just added.
                    Shape_GetTransSummaryReport_ReportColumns(d)
                    For Each r As DataRow In d.Rows
                        ' gp is DBNull on every row from the earlier sections, so only payable
                        ' rows are relabelled here.
                        If IsDBNull(r.Item("gp")) = False Then
                            r("maingroup") = "ح. أ. دفع"
                            ' A payable amount is always booked as outflow, and qtyin is zeroed so
                            ' these rows sum correctly next to the others.
                            r("qtyout") = r.Item("amount")
                            r("qtyin") = 0
                            ' Uses the same enum and the same mapping as the receivables section,
                            ' but casts inline.
                            Select Case CType(r.Item("movecode"), SystemEnums.EnumRecGuardsMovesCodes)
                                Case SystemEnums.EnumRecGuardsMovesCodes.checks_Back_to_Clients, SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks
                                    r("subgroup") = "ح. عملاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cl, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Clients_Payments_by_checks
                                    r("subgroup") = "تحت التحصيل بالبنك"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), br, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Creditors_Accounts
                                    r("subgroup") = "ح. دائنة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Creditors, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Debitors_Accounts
                                    r("subgroup") = "ح. مدينة متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), Debtors, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Dead_Debts
                                    r("subgroup") = "ح. ديون معدومة"
                                    r("name") = "تحويل أ. قبض لحساب ديون معدومة"
                                Case SystemEnums.EnumRecGuardsMovesCodes.Drawers_and_Partners
                                    r("subgroup") = "ح. جارى شركاء"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), dr, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.General_Expenses
                                    r("subgroup") = "ح. مصروفات عامة و متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), et, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.General_Income
                                    r("subgroup") = "ح. إيرادات متنوعة"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), it, "name")
                                Case SystemEnums.EnumRecGuardsMovesCodes.Return_From_Bank
                                    r("subgroup") = "أ. قبض مرتدة من البنك"
                                    r("name") = "إستلام أوراق فبض مرتدة من البنك"
                                Case SystemEnums.EnumRecGuardsMovesCodes.StartingBalance
                                    r("subgroup") = "رصيد أول المدة"
                                    r("name") = "رصيد أول المدة"
                                Case SystemEnums.EnumRecGuardsMovesCodes.Suppliers
                                    r("subgroup") = "ح. موردين"
                                    r("name") = GetDataBySerial(CInt(r.Item("sidecode")), cn, "name")
                                Case Else
                                    r("subgroup") = "حسابات أخرى"
                                    r("name") = "حسابات متنوعة"
                            End Select
                            If r("name").ToString.Trim.Length = 0 Then r("name") = "ح. متنوعة"
                        End If
                    Next
                End If
                ' Commits all the label and amount edits, so every row is Unchanged before the
                ' table is handed on.
                d.AcceptChanges()
                ' Rows from different sections or codes can share the same group and name after
                ' labelling. The combined table goes through this step, and its result is what the
                ' caller receives.
                Dim dd As DataTable = Format_TransSummaryReport_ToRemoveDuplications(d)
                ' d is disposed once the formatted table dd exists, so dd must not depend on d
                ' staying alive.
                d.Dispose()
                Return dd
            Catch ex As Exception
                ' The exception text is tagged with this function's name. If ThrowError returns,
                ' the caller gets Nothing and has to check for it.
                ThrowError(ex.ToString & ":: @reportsdb.GetTransSummaryReport")
                Return Nothing
            End Try
        End Using

    End Function

End Class
