''' <summary>
''' Reads POS machine balances from the database as DataTables: open voucher totals per client, cash
''' balances, visa balances and unpaid client-credit balances, each counted up to an integer move
''' date. Each shared function opens its own connection, builds a SELECT, fills a table, and on any
''' exception logs the error and returns Nothing, so callers must check for Nothing. The cash, visa
''' and unpaid functions switch between two query shapes depending on whether the continuous
''' cross-shift balances setup key exists. In their filters, POS 0 and branch 0 mean all POS
''' machines and all branches, and EnumStatus.ShowAll skips the status condition.
''' </summary>
Public Class POS_Account
    ''' <summary>
    ''' Serial and ConnStr are set only by the constructor. The shared functions below build their
    ''' own connections and do not read these fields.
    ''' </summary>
    Dim Serial As Integer = 0
    Dim ConnStr As String = ""

    Sub New(ByVal _PosCode As Integer)
        Serial = _PosCode
        ConnStr = StartupRoutines.DB.ExposeDbCnString(1234)
    End Sub


    ''' <summary>
    ''' Returns one row per client with the summed invoices of its client moves. Only moves whose
    ''' document belongs to POSID_, has safemove=0 and has a move date on or before TillDate_ are
    ''' counted. The connection string comes from SharedFunctions.GetConStr, not from the source the
    ''' other functions use.
    ''' </summary>
    Public Shared Function GetPos_OpenVouchersBalances_OverClients(ByVal POSID_ As Integer, ByVal TillDate_ As Integer) As DataTable

        Using Cn As New SqlClient.SqlConnection(SharedFunctions.GetConStr())
            Try
                Using CmdDA As New SqlClient.SqlDataAdapter("select c.client,SUM(c.invoices) as Invoices from cmoves c inner join documents d on d.serial=c.document where d.safemove=0 and d.pos=@pos and d.movedate<=@movedate group by c.client", Cn)
                    With CmdDA.SelectCommand.Parameters
                        .AddWithValue("@pos", POSID_)
                        .AddWithValue("@movedate", TillDate_)
                    End With
                    ' SqlCommand's default timeout is 30 seconds, so this allows 300 seconds.
                    CmdDA.SelectCommand.CommandTimeout *= 10
                    Dim Dta As New DataTable("D")
                    CmdDA.Fill(Dta)
                    Return Dta
                End Using
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: @Pos_Account.GetPos_OpenVouchersBalances_OverClients")
                Return Nothing
            End Try

        End Using

    End Function

    ''' <summary>
    ''' Gets The Cash Balance Of a Pos Machine
    ''' </summary>
    Public Shared Function GetPOSCashBalancesDataTable _
    (ByVal Status As SystemEnums.EnumStatus, ByVal POS As Integer, _
ByVal TillDate_ As Integer, Optional ByVal GroupByClient_ As Boolean = False, Optional ByVal BranchFilter_POS_ As Integer = 0) As DataTable
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim Dta As New DataTable("d")
                Using CmdDA As New SqlClient.SqlDataAdapter("", Cn)
                    ' With the key, each active POS balance is computed across all shifts. It is
                    ' the document total (amount + salestaxes - discount + additions - visapayment
                    ' - posunpaid + the visa discount function), minus net safe moves (qtyin -
                    ' qtyout), minus discounts on client moves linked to that POS's safe moves.
                    ' For example, 1000 in documents with 200 visa and 50 unpaid leaves 750, and a
                    ' 700 safe move brings the balance down to 50.
                    If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Enable_PosMachine_Continous_Cross_Shifts_Balances) = True Then
                        CmdDA.SelectCommand.CommandText = "select * from (select name,serial,((select isnull(SUM(amount+salestaxes-discount+Additions-visapayment-posunpaid+dbo.GetDocumentVisaDiscountOnPOS(d.serial)),0) from documents d where d.pos=p.serial and d.movedate<=@movedate)-(select isnull(SUM(qtyin-qtyout),0) from safemoves s where s.pos=p.serial and s.movedate<=@movedate) - (select isnull(SUM(discount),0) from cmoves c inner join safemoves s2 on s2.serial=c.safemove where s2.pos=p.serial and c.movedate<=@movedate)) as Balance from pos p where p.status=1" & _
    IIf(BranchFilter_POS_ = 0, "", " and p.branch=" & BranchFilter_POS_.ToString) & _
    ") as p"
                    Else
                        ' Without the key, only documents not yet moved to the safe (safemove=0)
                        ' and linked to a client through sidecode are summed per POS. Sales taxes
                        ' and the visa discount are not included here.
                        CmdDA.SelectCommand.CommandText = _
         "select name,serial,balance from (SELECT P.name,P.serial,P.client,ISNULL(SUM(D.amount-D.discount+D.additions-visapayment-posunpaid),0) " & _
             "AS balance FROM clients c INNER JOIN documents D ON c.serial=D.sidecode " & _
                        "INNER JOIN pos P ON D.pos=P.serial WHERE p.status=1" & _
    IIf(BranchFilter_POS_ = 0, "", " and p.branch=" & BranchFilter_POS_.ToString) & _
                        " and D.movedate<=@movedate and D.safemove=0 GROUP BY P.serial,P.name,P.client) as PB"
                    End If
                    ' The filters are appended after the closing alias of the derived table, so
                    ' they apply to its name, serial and balance columns in either shape. POS
                    ' machines with a zero balance are dropped, and the rows are sorted by name.
                    CmdDA.SelectCommand.CommandText &= _
                        " where balance<>0" & _
                        IIf(Status = SystemEnums.EnumStatus.ShowAll, "", " and serial in (select serial from pos where status=" & CInt(Status) & ")") & _
                        IIf(POS = 0, "", " and serial=" & POS) & _
IIf(BranchFilter_POS_ = 0, "", " and serial in (select inp.serial from pos inp where inp.branch=" & BranchFilter_POS_.ToString & ")") & _
                        " order by name"
                    With CmdDA.SelectCommand.Parameters
                        .AddWithValue("@movedate", TillDate_)
                    End With
                    ' This raises the default 30-second timeout to 180 seconds.
                    CmdDA.SelectCommand.CommandTimeout *= 6


                    CmdDA.Fill(Dta)
                End Using
                ' An empty table is returned when no POS matches. Nothing is returned only after
                ' an exception.
                Return Dta
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: POS_Account.GetPOSCashBalancesDataTable")
                Return Nothing
            End Try
        End Using
    End Function

    ''' <summary>
    ''' Gets the Visa Balance Of a POS
    ''' </summary>
    Public Shared Function GetPOSVisaBalancesDataTable _
    (ByVal Status As SystemEnums.EnumStatus, ByVal POS As Integer, ByVal _TillDate As Integer, Optional ByVal _BranchFilter_POS As Integer = 0) As DataTable
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim Dta As New DataTable("d")
                Using CmdDA As New SqlClient.SqlDataAdapter("", Cn)
                    ' With the key, visa payments minus the visa discount function are summed per
                    ' POS for documents with safemove=0 and a nonzero pos. Without the key,
                    ' documentsView rows that are joined to a client and have a nonzero visatype
                    ' are summed instead.
                    If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Enable_PosMachine_Continous_Cross_Shifts_Balances) = True Then
                        CmdDA.SelectCommand.CommandText = "select p.name,p.serial,sum(d.visapayment-dbo.GetDocumentVisaDiscountOnPOS(d.serial)) as balance from documents d inner join pos p on p.serial=d.pos where d.movedate<=@movedate and d.safemove=0 and d.pos<>0" & _
    IIf(Status = SystemEnums.EnumStatus.ShowAll, "", " and p.status=" & CInt(Status)) & _
    IIf(POS = 0, "", " and p.serial=@pos") & _
    IIf(_BranchFilter_POS = 0, "", " and p.branch=" & _BranchFilter_POS) & _
                        " group by p.serial,p.name"
                    Else
                        CmdDA.SelectCommand.CommandText = _
"select name,serial,balance from (SELECT P.name,P.serial,P.client,ISNULL(SUM(d.visapayment), 0) " & _
    "AS balance FROM clients C INNER JOIN documentsView D ON C.serial=D.sidecode INNER JOIN dbo.pos P ON D.pos=P.serial WHERE D.safemove=0 and D.visatype<>0" & _
  " and D.movedate<=@movedate" & _
    IIf(Status = SystemEnums.EnumStatus.ShowAll, "", " and p.status=" & CInt(Status)) & _
    IIf(POS = 0, "", " and p.serial=@pos") & _
    IIf(_BranchFilter_POS = 0, "", " and p.branch=" & _BranchFilter_POS) & _
    " GROUP BY P.serial,P.name,P.client) as PB"
                    End If
                    With CmdDA.SelectCommand.Parameters
                        .AddWithValue("@movedate", _TillDate)
                        ' @pos is always supplied, but the query text refers to it only when POS
                        ' is nonzero.
                        .AddWithValue("@pos", POS)
                    End With
                    CmdDA.Fill(Dta)
                End Using

                ' Zero balances are removed after the fill rather than in SQL. ToTable copies the
                ' rows that pass the filter into a new table, which is what the caller receives.
                With Dta.DefaultView
                    .RowFilter = "balance<>0"
                    Return Dta.DefaultView.ToTable
                End With
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: POS_Account.GetPOSVisaBalancesDataTable")
                Return Nothing
            End Try
        End Using
    End Function
    Public Shared Function GetPOSUnPaid_ClientCredit_BalancesDataTable _
    (ByVal Status As SystemEnums.EnumStatus, ByVal POS As Integer, ByVal TillDate_ As Integer, Optional ByVal BranchFilter_POS_ As Integer = 0) As DataTable
        Using Cn As New SqlClient.SqlConnection(StartupRoutines.DB.ExposeDbCnString(1234))
            Try
                Dim Dta As New DataTable("d")
                Using CmdDA As New SqlClient.SqlDataAdapter("", Cn)
                    ' This follows the same two shapes as the visa query but sums posunpaid.
                    ' Without the key, only documentsView rows with a nonzero posunpaid that are
                    ' joined to a client are counted.
                    If SoftexSetupKeys.IfExists(SoftexSetupKeys.EnumSoftexKeyValue.Enable_PosMachine_Continous_Cross_Shifts_Balances) = True Then
                        CmdDA.SelectCommand.CommandText = "select p.name,p.serial,isnull(sum(d.posunpaid),0) as balance from documents d inner join pos p on p.serial=d.pos where d.movedate<=@movedate and d.safemove=0 and d.pos<>0" & _
    IIf(Status = SystemEnums.EnumStatus.ShowAll, "", " and p.status=" & CInt(Status)) & _
    IIf(POS = 0, "", " and p.serial=@pos") & _
    IIf(BranchFilter_POS_ = 0, "", " and p.branch=" & BranchFilter_POS_.ToString) & _
                        " group by p.serial,p.name"
                    Else
                        CmdDA.SelectCommand.CommandText = _
"select name,serial,balance from (SELECT P.name,P.serial,P.client,ISNULL(SUM(d.PosUnPaid), 0) " & _
    "AS balance FROM clients C INNER JOIN documentsView D ON C.serial=D.sidecode INNER JOIN dbo.pos P ON D.pos=P.serial WHERE D.safemove=0 and D.posunpaid<>0" & _
  " and D.movedate<=@movedate" & _
    IIf(Status = SystemEnums.EnumStatus.ShowAll, "", " and p.status=" & CInt(Status)) & _
    IIf(POS = 0, "", " and p.serial=@pos") & _
    IIf(BranchFilter_POS_ = 0, "", " and p.branch=" & BranchFilter_POS_.ToString) & _
" GROUP BY P.serial,P.name,P.client) as PB"
                    End If
                    With CmdDA.SelectCommand.Parameters
                        .AddWithValue("@movedate", TillDate_)
                        ' As in the visa query, @pos is bound even when POS is 0, where the text
                        ' does not use it.
                        .AddWithValue("@pos", POS)
                    End With
                    CmdDA.Fill(Dta)
                End Using
                ' Rows whose unpaid total is zero are filtered out here, so a POS whose unpaid
                ' amounts cancel to zero does not appear.
                With Dta.DefaultView
                    .RowFilter = "balance<>0"
                    Return Dta.DefaultView.ToTable
                End With
            Catch ex As Exception
                SoftexEngine.Softex_Library_Variables_and_Routines.LogError(ex.ToString & " :: POS_Account.GetPOSUnPaid_ClientCredit_BalancesDataTable")
                Return Nothing
            End Try
        End Using
    End Function

End Class
